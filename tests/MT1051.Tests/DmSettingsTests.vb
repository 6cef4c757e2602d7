''' <summary>Direct mail (F9) and the printer setting (Shift+F5).</summary>
Public Class DmSettingsTests
    ''' <summary>
    ''' Switches the DM type in the settings and runs F9 for sales from 2026/11/01, with a top count
    ''' of 2 in amount mode. It returns the PDF path and, through arrKyaku, the chosen customer
    ''' codes.
    ''' </summary>
    Private Shared Function PrintDm(ByVal strDMType As String, ByRef arrKyaku() As Long) As String
        ListTests.ShopData()
        File.WriteAllText(SettingsFile, File.ReadAllText(SettingsFile).Replace("<XmlDMType>0<", "<XmlDMType>" & strDMType & "<"))
        ' arrCodes is needed because a VB lambda cannot use a ByRef parameter; its value is copied
        ' to arrKyaku after the run.
        Dim arrCodes() As Long = Nothing
        Dim strPdf As String = ReportTests.PrintedPdf(Sub() RunProgram(Sub(dlg)
                                                                          Enter(dlg, dlg.txt日付From, "20261101")
                                                                          Enter(dlg, dlg.txt委託From, "2")
                                                                          dlg.rbn1_2.Checked = True
                                                                          dlg.CntFP.mbtnF(9).PerformClick()
                                                                          ' mintKyaku_Max is taken as the number of valid
                                                                          ' codes in mlngKyaku.
                                                                          arrCodes = gobjDM_Print.mlngKyaku.Take(gobjDM_Print.mintKyaku_Max).ToArray()
                                                                      End Sub))
        arrKyaku = arrCodes
        Return strPdf
    End Function

    <Fact>
    Public Sub F9_PrintsAPostcardForEachOfTheTopCustomersAcrossStores()
        Dim arrKyaku() As Long = Nothing
        Dim strPdf As String = PrintDm("0", arrKyaku)
        '//101: 1500 in store 1 and 700 in store 2
        Assert.Equal({102L, 101L}, arrKyaku)
        ' Type 0 prints one postcard per page.
        Assert.Equal(2, ReportTests.PageCount(strPdf))
    End Sub

    <Fact>
    Public Sub F9_LabelsPutSeveralCardsOnAPage()
        Dim arrKyaku() As Long = Nothing
        ' Type 1 fits both cards onto one page.
        Assert.Equal(1, ReportTests.PageCount(PrintDm("1", arrKyaku)))
    End Sub

    <Fact>
    Public Sub F9_NoSalesInRange_Message15AndNothingPrinted()
        ListTests.ShopData()
        Dim intMax As Integer
        RunProgram(Sub(dlg)
                       ' -1 serves as a marker: finding it unchanged afterwards shows that F9
                       ' built no list, since nothing was sold from 2027/01/01 on.
                       gobjDM_Print.mintKyaku_Max = -1
                       Enter(dlg, dlg.txt日付From, "20270101")
                       Enter(dlg, dlg.txt委託From, "2")
                       dlg.CntFP.mbtnF(9).PerformClick()
                       intMax = gobjDM_Print.mintKyaku_Max
                   End Sub)
        Assert.Equal({Message(15)}, Messages)
        Assert.Equal(-1, intMax)
    End Sub

    <Fact>
    Public Sub ShiftF5_SavesThePrinter_CancelKeepsIt()
        FreshData()
        Dim strAfterCancel As String = Nothing
        Dim frmFirst As Form = Nothing
        ' OnForm receives the settings form that Shift+F5 opens and answers it.
        OnForm = Sub(frm)
                     frmFirst = frm
                     Dim frmSet As FrmMT1051_設定 = frm
                     frmSet.cboプリンター.Text = "PDF"
                     frmSet.btnOK.PerformClick()
                 End Sub
        RunProgram(Sub(dlg)
                       dlg.CntFP.mbtnF(17).PerformClick()
                       Assert.Equal("PDF", gstrPrinterNm)
                       ' OK closes and disposes the settings form.
                       Assert.True(frmFirst.IsDisposed)
                       OnForm = Sub(frm)
                                    Dim frmSet As FrmMT1051_設定 = frm
                                    frmSet.cboプリンター.Text = "Other"
                                    frmSet.btnCancel.PerformClick()
                                End Sub
                       dlg.CntFP.mbtnF(17).PerformClick()
                       strAfterCancel = gstrPrinterNm
                   End Sub)
        Assert.Equal("PDF", strAfterCancel)
        '//The next start reads it back and shows it in the header
        gstrPrinterNm = ""
        RunProgram(Sub(dlg) Assert.Equal("PDF", dlg.CntHP.mcntHP_NAME(11)))
        Assert.Equal("PDF", gstrPrinterNm)
    End Sub
End Class
