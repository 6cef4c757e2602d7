Imports System.Drawing.Printing
Imports PdfSharp.Pdf.IO

''' <summary>The list on screen (F5), printed (F6) and as a PDF file (F7).</summary>
Public Class ReportTests
    '//60 customers of store 1: two pages
    Private Shared Sub SixtyCustomers()
        ' FreshData empties the master and sales tables, so these 60 customers and their sales are
        ' the only rows the list can read.
        FreshData()
        Sql("INSERT INTO tenpo (kaisya, tenpo, nm) VALUES (1, 1, '本店')")
        For intI As Integer = 1 To 60
            ' Customer codes run from 201 to 260, and each code gets one sale in store 1 on the
            ' same date, from 100 up to 6000.
            Customer(200 + intI, "客" & intI, "住所" & intI, 1, 0, 20261201)
            Sale(20261201, 1, 200 + intI, 1, 100 * intI)
        Next
    End Sub

    Private Shared Sub Press(ByVal dlg As Frmプリント範囲, ByVal intKey As Integer)
        ' Enter types the value and then moves focus to F1, so the box's leave handling runs
        ' before the function key is clicked.
        Enter(dlg, dlg.txt委託From, "60")
        ' mbtnF is indexed by key number, so 5, 6 and 7 here stand for F5, F6 and F7.
        dlg.CntFP.mbtnF(intKey).PerformClick()
    End Sub

    Public Shared Function PageCount(ByVal strPdf As String) As Integer
        Return PdfReader.Open(strPdf, PdfDocumentOpenMode.Import).PageCount
    End Function

    ''' <summary>The PDF file that the printer stand-in makes of the next job.</summary>
    Public Shared Function PrintedPdf(ByVal print As Action) As String
        Dim strDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Directory.CreateDirectory(strDir)
        Dim arrBefore() As String = Directory.GetFiles(strDir)
        print()
        ' The folder is polled 60 times at 500 ms each, about 30 seconds, before giving up.
        For intWait As Integer = 1 To 60
            Threading.Thread.Sleep(500)
            Dim arrNew() As String = Directory.GetFiles(strDir).Except(arrBefore).ToArray()
            ' The check waits for exactly one new file with some content, and the extra second
            ' lets writing finish before the path is returned.
            If arrNew.Length = 1 AndAlso New FileInfo(arrNew(0)).Length > 0 Then
                Threading.Thread.Sleep(1000)
                Return arrNew(0)
            End If
        Next
        Throw New TimeoutException("no printed PDF")
    End Function

    <Fact>
    Public Sub F5_ShowsTheListPages()
        SixtyCustomers()
        Dim intPages As Integer
        Dim frmReport As Form = Nothing
        ' The timer in TestHost calls OnForm when the report form shows. Running its document
        ' through a PreviewPrintController counts the rendered pages without a printer.
        OnForm = Sub(frm)
                     frmReport = frm
                     Dim doc As PrintDocument = frm.Controls.OfType(Of PrintPreviewControl).Single().Document
                     Dim ctl As New PreviewPrintController
                     doc.PrintController = ctl
                     doc.Print()
                     intPages = ctl.GetPreviewPageInfo().Length
                 End Sub
        RunProgram(Sub(dlg) Press(dlg, 5))
        Assert.Equal(2, intPages)
        '//The closed report form is disposed, not left to pile up
        Assert.True(frmReport.IsDisposed)
    End Sub

    <Fact>
    Public Sub F6_PrintsOnTheDefaultPrinter()
        SixtyCustomers()
        ' The folder listing is taken before RunProgram starts, so only files from this job count
        ' as new.
        Dim strPdf As String = PrintedPdf(Sub() RunProgram(Sub(dlg) Press(dlg, 6)))
        Assert.Equal(2, PageCount(strPdf))
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf_CancelAndWrongNameStop()
        SixtyCustomers()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "mt1051-list.pdf")
        ' The file is deleted first, so the final count can only read what this run wrote.
        File.Delete(strFile)
        RunProgram(Sub(dlg)
                       Press(dlg, 7)
                       Assert.Equal(Message(29), MessageLine(dlg))
                       DirectCast(gobjCommDB, AnswerCommDB).mstrAnswer = Nothing
                       ' A Nothing answer acts as Cancel in the save dialog, and the later .txt
                       ' path tests a wrong file name.
                       Press(dlg, 7)
                       Assert.Equal(Message(21), MessageLine(dlg))
                       DirectCast(gobjCommDB, AnswerCommDB).mstrAnswer = "/tmp/list.txt"
                       Press(dlg, 7)
                       Assert.Equal(Message(23), MessageLine(dlg))
                   End Sub, strFile)
        Assert.Equal(2, PageCount(strFile))
    End Sub
End Class
