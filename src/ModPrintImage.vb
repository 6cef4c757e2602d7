Imports System.Drawing.Printing

''' <summary>
''' Mono's printer surface puts text at the wrong place (its coordinates are scaled by 100/72),
''' while images land right: each page is drawn into a 200 dpi image that is placed on the page.
''' </summary>
Public Module ModPrintImage
    Public Sub subPrintPageImage(ByVal e As PrintPageEventArgs, ByVal draw As Action(Of Graphics))
        Using bmp As New Bitmap(e.PageBounds.Width * 2, e.PageBounds.Height * 2)
            bmp.SetResolution(100, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.ScaleTransform(2, 2)
                draw(g)
            End Using
            e.Graphics.DrawImage(bmp, e.PageBounds)
        End Using
    End Sub
End Module
