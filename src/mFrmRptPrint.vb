Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' The follow-up list drawn from gdtbMain, one page layout for all outputs: gintPrintType 1 shows
''' it in this window, 2 prints it on gstrPrinterNm (blank: the default printer), 3 writes it as a
''' PDF to gobjCommDB.mstrCSV_Write_File_Name.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    ''' <summary>
    ''' One document serves preview, print and PDF, so all three share the layout of subDrawPage.
    ''' </summary>
    Private mDoc As New PrintDocument
    Private mPreview As New PrintPreviewControl With {.Dock = DockStyle.Fill, .Zoom = 1.0}
    ''' <summary>
    ''' mintRow is the next row of gdtbMain to draw and carries over between PrintPage calls;
    ''' mintPage counts the pages drawn.
    ''' </summary>
    Private mintRow As Integer
    Private mintPage As Integer
    '//列の左端 (1/100 inch): 得意先番号, 名称, 住所, 電話番号, 店舗, 地区, 数量/金額 (右寄せの右端), お買上日
    Private ReadOnly mintX() As Integer = {30, 100, 220, 450, 550, 590, 710, 720}

    Public Sub New()
        Text = gstrPGMID & " " & gHeaderTitle
        ClientSize = New Size(900, 680)
        StartPosition = FormStartPosition.CenterScreen
        AddHandler mDoc.BeginPrint, Sub()
                                        ' Reset at every rendering; without it, a second rendering
                                        ' of the same document would start past the last row and
                                        ' produce an empty page.
                                        mintRow = 0
                                        mintPage = 0
                                    End Sub
        ' subDrawPage draws into the bitmap of subPrintPageImage at twice the scale, while e still
        ' supplies the page and margin bounds in 1/100 inch.
        AddHandler mDoc.PrintPage, Sub(sender, e) subPrintPageImage(e, Sub(g) subDrawPage(g, e))
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The printer name is set only for direct printing, and a blank name keeps the default
        ' printer.
        If gintPrintType = 2 And gstrPrinterNm.Trim <> "" Then mDoc.PrinterSettings.PrinterName = gstrPrinterNm.Trim
        mDoc.DocumentName = gHeaderTitle
        Select Case gintPrintType
            Case 1      '//表示
                Dim tls As New ToolStrip With {.Dock = DockStyle.Top}
                tls.Items.Add("前頁", Nothing, Sub() mPreview.StartPage = Math.Max(mPreview.StartPage - 1, 0))
                ' Once the preview has rendered, mintPage holds the page count, so the last page
                ' index is mintPage - 1.
                tls.Items.Add("次頁", Nothing, Sub() mPreview.StartPage = Math.Min(mPreview.StartPage + 1, mintPage - 1))
                tls.Items.Add("閉じる", Nothing, Sub() Close())
                Controls.Add(mPreview)
                Controls.Add(tls)
                mPreview.Document = mDoc
            Case 2      '//即印字
                ' StandardPrintController prints without showing a progress dialog.
                mDoc.PrintController = New StandardPrintController
                mDoc.Print()
            Case 3      '//ＰＤＦ
                subPDF_Write(gobjCommDB.mstrCSV_Write_File_Name)
        End Select
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Types 2 and 3 finish their work in OnLoad, so only the preview window stays open.
        If gintPrintType <> 1 Then Close()
    End Sub

    '''<summary>
    '''印刷と同じ描画のページ画像を1ページずつPDFにする
    '''</summary>
    Private Sub subPDF_Write(ByVal strFile As String)
        ' The preview controller keeps every page as an image instead of sending it to a printer,
        ' and these images become the PDF pages.
        Dim ctl As New PreviewPrintController
        mDoc.PrintController = ctl
        mDoc.Print()
        Using pdf As New PdfDocument
            For Each info As PreviewPageInfo In ctl.GetPreviewPageInfo()
                Dim page As PdfPage = pdf.AddPage()
                ' PhysicalSize is in 1/100 inch and a point is 1/72 inch, so a page of 850 by 1100
                ' becomes 612 by 792 points.
                page.Width = XUnit.FromPoint(info.PhysicalSize.Width * 0.72)
                page.Height = XUnit.FromPoint(info.PhysicalSize.Height * 0.72)
                Using ms As New MemoryStream
                    info.Image.Save(ms, ImageFormat.Png)
                    ' Rewinding after the write lets XImage read the PNG from its start.
                    ms.Position = 0
                    Using img As XImage = XImage.FromStream(ms), gfx As XGraphics = XGraphics.FromPdfPage(page)
                        gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point)
                    End Using
                End Using
                ' Each page image is released once it has been placed in the PDF.
                info.Image.Dispose()
            Next
            pdf.Save(strFile)
        End Using
    End Sub

    Private Sub subDrawPage(ByVal g As Graphics, ByVal e As PrintPageEventArgs)
        Dim intBottom As Integer = e.MarginBounds.Bottom
        Dim intY As Integer = 40
        ' Reset on each page so that the first row of every page gets its store heading.
        Dim intTenpo As Integer = -1
        Dim fntTitle As New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
        Dim fnt As New Font(FontFamily.GenericSansSerif, 8)
        Dim fmtRight As New StringFormat With {.Alignment = StringAlignment.Far}
        mintPage += 1
        g.DrawString(gHeaderTitle, fntTitle, Brushes.Black, 30, intY)
        ' With fmtRight, the date and page number end 30 units from the right edge of the page.
        g.DrawString(Format(gintSTART_Date, "0000/00/00") & "   " & mintPage & " 頁", fnt, Brushes.Black, e.PageBounds.Width - 30, intY, fmtRight)
        intY += 40
        '//見出し (7列目の空欄は数量／金額)
        With gudt帳票ヘッダー項目Data(1)
            Dim arrHead() As String = {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6,
                If(.mstrHeaderNm7.Trim = "", If(gintRbnFlag1 = 1, "数量", "金額"), .mstrHeaderNm7), .mstrHeaderNm8}
            For intC As Integer = 0 To 7
                ' Column 6 is right-aligned, so its x of 710 is where the numbers end.
                g.DrawString(arrHead(intC).Trim, fnt, Brushes.Black, mintX(intC), intY, If(intC = 6, fmtRight, StringFormat.GenericDefault))
            Next
        End With
        intY += 18
        g.DrawLine(Pens.Black, 30, intY, e.PageBounds.Width - 30, intY)
        intY += 4
        While mintRow < gdtbMain.Rows.Count
            ' The margin of 36 leaves room for one row plus a possible store heading, at 18 each.
            ' Rows that do not fit wait for the next page through mintRow.
            If intY + 36 > intBottom Then Exit While
            Dim dROW As DataRow = gdtbMain.Rows(mintRow)
            '//店舗ごと (ページの先頭でも店舗を出す)
            If CInt(dROW("TENPO")) <> intTenpo Then
                intTenpo = CInt(dROW("TENPO"))
                g.DrawString("店舗 " & intTenpo & "  " & gFnc店舗名称取得(intTenpo), fnt, Brushes.Black, 30, intY)
                intY += 18
            End If
            Dim arrCell() As String = {dROW("KYAKU").ToString, dROW("NAME").ToString, dROW("ADDR").ToString, dROW("TEL").ToString,
                dROW("K_TENPO").ToString, dROW("CHIKUNM").ToString, Format(dROW("URI"), "#,##0.##"),
                If(CInt(dROW("UDATE")) = 0, "", Format(dROW("UDATE"), "0000/00/00"))}
            For intC As Integer = 0 To 7
                g.DrawString(arrCell(intC), fnt, Brushes.Black, mintX(intC), intY, If(intC = 6, fmtRight, StringFormat.GenericDefault))
            Next
            intY += 18
            mintRow += 1
        End While
        ' Another PrintPage call follows only while rows remain.
        e.HasMorePages = mintRow < gdtbMain.Rows.Count
        fntTitle.Dispose() : fnt.Dispose() : fmtRight.Dispose()
    End Sub
End Class
