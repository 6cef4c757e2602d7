Imports System.Drawing.Printing

''' <summary>
''' Direct-mail address cards: one card per customer code in mlngKyaku(0 .. mintKyaku_Max - 1),
''' name and address from kmf, printed on gstrPrinterNm (blank: the default printer).
''' mintDMType 0 prints one postcard a page, any other value address labels, 2 x 6 a page.
''' </summary>
Public Class ClsDM_Print
    ''' <summary>
    ''' Must be set before SubDM_print_GO, which hands its connection to the customer reader.
    ''' </summary>
    Public mobjcommdb As ClsCommDB
    Public mHeaderTitle As String
    Public mlng担当者 As Long
    Public mintDMType As Integer
    Public mintKaisya As Integer
    ''' <summary>
    ''' Must hold at least mintKyaku_Max entries, because cards are read from index 0 upward.
    ''' </summary>
    Public mlngKyaku() As Long
    Public mintKyaku_Max As Integer

    ''' <summary>
    ''' Position in mlngKyaku; it carries over between PrintPage calls, so each page continues where
    ''' the last one stopped.
    ''' </summary>
    Private mintCard As Integer
    Private mobjKmf As New ClsKmf

    Public Sub SubDM_print_GO()
        Using doc As New PrintDocument
            If gstrPrinterNm.Trim <> "" Then doc.PrinterSettings.PrinterName = gstrPrinterNm.Trim
            doc.DocumentName = mHeaderTitle.Trim & " " & Format(mlng担当者, "00000")
            doc.PrintController = New StandardPrintController
            ' PaperSize units are hundredths of an inch, so 394 x 583 is 3.94 x 5.83 inches; label
            ' mode keeps the printer's default paper.
            If mintDMType = 0 Then doc.DefaultPageSettings.PaperSize = New PaperSize("はがき", 394, 583)
            mobjKmf.mcnnMate = mobjcommdb.mcnnMate
            ' Reset so every print run starts again at the first customer.
            mintCard = 0
            ' Each page event passes subDrawPage, together with the event args, as the drawing
            ' step for that page.
            AddHandler doc.PrintPage, Sub(sender, e) subPrintPageImage(e, Sub(g) subDrawPage(g, e))
            ' StandardPrintController prints without the progress dialog that the default
            ' controller shows.
            doc.Print()
        End Using
    End Sub

    Private Sub subDrawPage(ByVal g As Graphics, ByVal e As PrintPageEventArgs)
        ' Cards per page: one postcard, or 12 labels in 2 columns by 6 rows.
        Dim intPerPage As Integer = If(mintDMType = 0, 1, 12)
        Dim intCell As Integer
        For intCell = 0 To intPerPage - 1
            ' Stops partway through a page once the last customer is placed.
            If mintCard >= mintKyaku_Max Then Exit For
            If mintDMType = 0 Then
                subCard(g, New Rectangle(40, 60, 320, 480), 12)
            Else
                ' Cell 5 gives column 5 Mod 2 = 1 and row 5 \ 2 = 2, so the label sits at (430,
                ' 400) with size 370 x 170.
                subCard(g, New Rectangle(40 + (intCell Mod 2) * 390, 40 + (intCell \ 2) * 180, 370, 170), 9)
            End If
            ' Advances even when subCard finds no customer, so that code is skipped and its cell
            ' stays blank.
            mintCard += 1
        Next
        ' With 13 customers in label mode, page 1 takes 12, HasMorePages is True, and page 2 takes
        ' the last one.
        e.HasMorePages = mintCard < mintKyaku_Max
    End Sub

    '''<summary>
    '''宛名1枚: 住所1..3、氏名 様
    '''</summary>
    Private Sub subCard(ByVal g As Graphics, ByVal rect As Rectangle, ByVal sngSize As Single)
        ' Clearing first keeps fields from the previous customer out of this card.
        mobjKmf.sub顧客_Clear_All()
        mobjKmf.mudtKMF(0).mintKAISYA = mintKaisya
        mobjKmf.mudtKMF(0).mlngCD = mlngKyaku(mintCard)
        ' An unknown customer code draws nothing in this cell.
        If Not mobjKmf.fnc顧客_get() Then Exit Sub
        ' The name is drawn half again as large as the address: 18 for a postcard, 13.5 for a
        ' label.
        Using fnt As New Font(FontFamily.GenericSansSerif, sngSize), fntName As New Font(FontFamily.GenericSansSerif, sngSize * 1.5F)
            With mobjKmf.mudtKMF(0)
                g.DrawString(.mstrADDR1 & vbCrLf & .mstrADDR2 & vbCrLf & .mstrADDR3, fnt, Brushes.Black, rect.Left, rect.Top)
                ' The name starts an eighth of the width in and halfway down; for the postcard
                ' rectangle that is (80, 300).
                g.DrawString(.mstrNM & "　様", fntName, Brushes.Black, rect.Left + rect.Width \ 8, rect.Top + rect.Height \ 2)
            End With
        End Using
    End Sub
End Class
