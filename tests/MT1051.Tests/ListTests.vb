''' <summary>The aggregation form and the F8 CSV list through the launcher's pipeline.</summary>
Public Class ListTests
    ''' <summary>Two stores, four customers, sales in and out of the date range.</summary>
    Public Shared Sub ShopData()
        FreshData()
        Sql("INSERT INTO tenpo (kaisya, tenpo, nm) VALUES (1, 1, '本店'), (1, 2, '駅前店')")
        ' The area names are sub codes 1 and 2 under main code 90, and the list shows them as 地区.
        Sql("INSERT INTO sname (kaisya, main, sub, nm) VALUES (1, 90, 1, '北地区'), (1, 90, 2, '南地区')")
        Customer(101, "山田", "東京都北区", 1, 1, 20261201)
        Customer(102, "佐藤", "東京都南区", 2, 2, 20261130)
        Customer(103, "鈴木", "東京都北区", 1, 1, 20261115)
        Customer(104, "田中", "東京都南区", 1, 2, 20251101)
        ' Customer 101 buys in both stores, 1500 in store 1 and 700 in store 2. Customer 104's
        ' only sale is in 2025, and the last sale has customer 0.
        Sale(20261201, 1, 101, 2, 1000, intBunri:=10, intBumon:=20, lngSyohn:=4901)
        Sale(20261202, 1, 101, 1, 500, intBunri:=11)
        Sale(20261130, 2, 102, 1, 3000, intBumon:=21)
        Sale(20261115, 1, 103, 5, 800, lngSyohn:=4902)
        Sale(20261110, 2, 101, 1, 700)
        Sale(20251101, 1, 104, 9, 9000)
        Sale(20261201, 1, 0, 1, 999)
    End Sub

    Private Shared Sub Fill(ByVal dlg As Frmプリント範囲, ByVal strTop As String)
        ' Covers 2026/11/01 to 2026/12/31 in amount mode with the given top count.
        Enter(dlg, dlg.txt日付From, "2026/11/01")
        Enter(dlg, dlg.txt日付To, "2026/12/31")
        Enter(dlg, dlg.txt委託From, strTop)
        dlg.rbn1_2.Checked = True
    End Sub

    <Fact>
    Public Sub F8_WritesTopNCustomersByStore()
        ShopData()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "mt1051-list.csv")
        File.Delete(strFile)
        RunProgram(Sub(dlg)
                       Fill(dlg, "2")
                       ' The lower bound of 750 drops 101's 700 in store 2.
                       Enter(dlg, dlg.txtレポートFrom, "750")
                       Enter(dlg, dlg.txtレポートTo, "99999999")
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal(Message(27), MessageLine(dlg))
                   End Sub, strFile)
        '//700 is below the amount range, 800 is third of the top 2
        Assert.Equal({"お買上げフォローリスト(MT1051)", "",
                      "店舗,店舗名称,得意先番号,得意先名称,住所,電話番号,店舗,地区,金額,お買上日",
                      "1,本店,101,山田,東京都北区,03-0000-0101,1,北地区,1500,20261201,",
                      "2,駅前店,102,佐藤,東京都南区,03-0000-0102,2,南地区,3000,20261130,"}, File.ReadAllLines(strFile, Sjis))
        ' The folder of the written file is remembered without its trailing slash.
        Assert.Equal(Path.GetTempPath().TrimEnd("/"c), gstrIniCSV_WRITE_PATHLast)
    End Sub

    <Fact>
    Public Sub F8_ErrorPaths()
        ShopData()
        RunProgram(Sub(dlg)
                       ' The cast gives access to mstrAnswer, which the later cases set as the
                       ' chosen file name.
                       Dim commDB As AnswerCommDB = gobjCommDB
                       ' A top count of 0 leaves no rows, which gives Message(15).
                       Fill(dlg, "0")
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal({Message(15)}, Messages)
                       Enter(dlg, dlg.txt委託From, "5")
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal(Message(21), MessageLine(dlg))
                       ' A name ending in .txt gives Message(22); a folder that does not exist
                       ' gives Message(15) followed by Message(20).
                       commDB.mstrAnswer = "/tmp/list.txt"
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal(Message(22), MessageLine(dlg))
                       commDB.mstrAnswer = "/no/such/folder/list.CSV"
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal({Message(15), Message(20)}, Messages)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Aggregation_FiltersEachRangeAndGroupsByStoreAndCustomer()
        ShopData()
        ' The form is shown modally, so it runs on the UI thread.
        OnUiThread(Sub()
                       Using cnn As New NpgsqlConnection(ConnStr)
                           cnn.Open()
                           gintIni会社 = 1
                           Dim Query = Function(intNo As Integer, lngFrom As Long, lngTo As Long) As String
                                           Dim frm As New Frm集計明細 With {.gcnnMate = cnn}
                                           ' Grouping by store and then customer gives the keys
                                           ' GTENPO and GKAYKU, in that order in the result.
                                           frm.gPara基本(3).intGroup = 0
                                           frm.gPara基本(12).intGroup = 1
                                           frm.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
                                           ' With intNo 0 no filter is set, since index 0 is never
                                           ' read.
                                           frm.gPara基本(intNo).blnWhereFlag = intNo > 0
                                           frm.gPara基本(intNo).lngFrom = lngFrom
                                           frm.gPara基本(intNo).lngTo = lngTo
                                           frm.ShowDialog()
                                           Return String.Join(" ", frm.gudtOutTable_1.Rows.Cast(Of DataRow).Select(
                                               Function(r) r("GTENPO") & "-" & r("GKAYKU") & ":" & CDec(r("URIALL_KOSU")) & "/" & r("URIALL_URKEI")))
                                       End Function
                           ' Store 1, customer 101 sums 2 + 1 items and 1000 + 500; customer 0's
                           ' sale forms its own group.
                           Assert.Equal("1-0:1.00/999 1-101:3.00/1500 1-103:5.00/800 1-104:9.00/9000 2-101:1.00/700 2-102:1.00/3000", Query(0, 0, 0))
                           ' The date range drops 104's sale from 2025.
                           Assert.Equal("1-0:1.00/999 1-101:3.00/1500 1-103:5.00/800 2-101:1.00/700 2-102:1.00/3000", Query(1, 20261101, 20261231))
                           ' Index 3 filters tenpo, leaving only store 2.
                           Assert.Equal("2-101:1.00/700 2-102:1.00/3000", Query(3, 2, 2))
                           ' Index 5 filters bunri; 11 matches only the 500 sale, so 101 in store
                           ' 1 shows 1 item.
                           Assert.Equal("1-101:1.00/500", Query(5, 11, 11))
                           Assert.Equal("2-102:1.00/3000", Query(6, 21, 21))
                           ' Index 10 filters syohn.
                           Assert.Equal("1-103:5.00/800", Query(10, 4902, 4902))
                           ' Index 12 filters kyaku, and 101 still appears once per store.
                           Assert.Equal("1-101:3.00/1500 2-101:1.00/700", Query(12, 101, 101))
                       End Using
                   End Sub)
    End Sub
End Class
