Imports System.Threading
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program in this process on a UI thread of its own, as mFrmMT1051.Main does, and plays
''' the user: a script acts on the print-range dialog once it is shown, a timer answers the
''' windows that the program opens (message boxes, the input box, the report and settings forms).
''' </summary>
Public Module TestHost
    Public Const ConnStr As String = "Host=localhost;Port=5432;Database=mt1051;Username=mt1051;Password=mt1051"
    '//The program keeps its INI folder next to the running executable: under test, the test host.
    Public ReadOnly IniDir As String = Path.Combine(Application.StartupPath, "INI")
    Public ReadOnly DefFile As String = Path.Combine(IniDir, "MT1051_お買上フォローリスト.xml")
    Public ReadOnly SettingsFile As String = Path.Combine(IniDir, "初期設定.xml")
    Public ReadOnly Sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Public Messages As New List(Of String)
    Public InputAnswer As String
    Public OnForm As Action(Of Form)

    ''' <summary>The save dialog's answer: a full path, or Nothing for Cancel.</summary>
    Public Class AnswerCommDB
        Inherits ClsCommDB
        Public mstrAnswer As String
        Protected Overrides Function fncファイル名選択() As String
            Return mstrAnswer
        End Function
    End Class

    Public Sub Sql(ByVal strSql As String, ByVal ParamArray arrValue() As Object)
        Scalar(strSql, arrValue)
    End Sub

    ''' <summary>Empty masters and sales; the shipped settings; no screen definition.</summary>
    Public Sub FreshData()
        Sql("TRUNCATE systm, tenpo, sname, kmf, urtzm")
        Directory.CreateDirectory(IniDir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "初期設定.xml"), SettingsFile, True)
        File.Delete(DefFile)
        OnForm = Nothing
    End Sub

    Public Sub Customer(ByVal lngCd As Long, ByVal strNm As String, ByVal strAddr As String, ByVal intTenpo As Integer, ByVal intChiku As Integer, ByVal intUdate As Integer)
        Sql("INSERT INTO kmf (kaisya, cd, chiku, nm, addr1, addr2, tel, tenpo, udate) VALUES (1, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
            lngCd, intChiku, strNm, strAddr, "丁目" & lngCd, "03-0000-" & Format(lngCd, "0000"), intTenpo, intUdate)
    End Sub

    Public Sub Sale(ByVal intDate As Integer, ByVal intTenpo As Integer, ByVal lngKyaku As Long, ByVal decKosu As Decimal, ByVal decUrkei As Decimal,
                    Optional ByVal intBunri As Integer = 0, Optional ByVal intBumon As Integer = 0, Optional ByVal lngSyohn As Long = 0)
        Sql("INSERT INTO urtzm (kaisya, hiduke, tenpo, bunri, bumon, syohn, kyaku, kosu, urkei) VALUES (1, @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
            intDate, intTenpo, intBunri, intBumon, lngSyohn, lngKyaku, decKosu, decUrkei)
    End Sub

    ''' <summary>A fresh set of the program's shared objects, as a new process has.</summary>
    Private Sub NewProgramObjects(ByVal strAnswer As String)
        gobjCommDB = New AnswerCommDB With {.mstrAnswer = strAnswer}
        gobjTenpo = New ClsTenpo : gobjDbnri = New ClsDbnri : gobjBunri = New ClsBunri : gobjBumon = New ClsBumon
        gobjTanto = New ClsTanto : gobjSiire = New ClsSiire : gobjMaker = New ClsMaker : gobjSyohn = New ClsSyohn
        gobjKmf = New ClsKmf : gobjClass = New ClsClass : gobjSname = New ClsSname : gobjRegmf = New ClsRegmf
        gobjSystm = New ClsSystm : gobjDM_Print = New ClsDM_Print
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrmプリント範囲 = New Frmプリント範囲
        mcnnMate = New NpgsqlConnection
        gdtbMain = New DataTable : gdtbDm = New DataTable : gdtbSname = New DataTable
        Messages.Clear()
    End Sub

    ''' <summary>Runs code on a new UI thread and waits for it.</summary>
    Public Sub OnUiThread(ByVal work As Action)
        Dim exError As Exception = Nothing
        Dim thd As New Thread(Sub()
                                  Try
                                      work()
                                  Catch ex As Exception
                                      exError = ex
                                  End Try
                              End Sub)
        thd.SetApartmentState(ApartmentState.STA)
        thd.Start()
        If Not thd.Join(120000) Then Throw New TimeoutException("UI thread did not finish")
        If exError IsNot Nothing Then Throw New Exception("On the UI thread: " & exError.Message, exError)
    End Sub

    ''' <summary>
    ''' Starts the program; once the dialog is shown, runs the script, then presses F1 (終了).
    ''' </summary>
    Public Sub RunProgram(ByVal script As Action(Of Frmプリント範囲), Optional ByVal strAnswer As String = Nothing)
        Dim exScript As Exception = Nothing
        OnUiThread(Sub()
                       NewProgramObjects(strAnswer)
                       Dim dlg As Frmプリント範囲 = gFrmプリント範囲
                       AddHandler dlg.Shown, Sub() dlg.BeginInvoke(New MethodInvoker(
                           Sub()
                               Try
                                   script(dlg)
                               Catch ex As Exception
                                   exScript = ex
                               End Try
                               dlg.CntFP.mbtnF(1).PerformClick()
                           End Sub))
                       Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
                       Dim setDone As New HashSet(Of Form)
                       AddHandler tmr.Tick, Sub() AnswerWindows(setDone)
                       tmr.Start()
                       Application.Run(New mFrmMT1051)
                       tmr.Stop()
                   End Sub)
        If exScript IsNot Nothing Then Throw New Exception("In the script: " & exScript.Message, exScript)
    End Sub

    Private Sub AnswerWindows(ByVal setDone As HashSet(Of Form))
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If setDone.Contains(frm) OrElse Not frm.Visible Then Continue For
            If TypeOf frm Is mFrmMT1051 OrElse TypeOf frm Is Frmプリント範囲 OrElse TypeOf frm Is Frm集計明細 Then Continue For
            setDone.Add(frm)
            If frm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                frm.Close()
            ElseIf TypeOf frm Is mFrmRptPrint Or TypeOf frm Is FrmMT1051_設定 Then
                OnForm?.Invoke(frm)
                If frm.Visible Then frm.Close()
            Else
                '//The input box: type the answer and confirm
                Dim txt As TextBox = frm.Controls.OfType(Of TextBox).First()
                txt.Text = InputAnswer
                frm.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Types into a box and leaves it, as the user's Tab does.</summary>
    Public Sub Enter(ByVal dlg As Frmプリント範囲, ByVal txt As TextBox, ByVal strValue As String)
        txt.Focus()
        txt.Text = strValue
        dlg.CntFP.mbtnF(1).Focus()
        Application.DoEvents()
    End Sub

    Public Function Scalar(ByVal strSql As String, ByVal ParamArray arrValue() As Object) As String
        Using cnn As New NpgsqlConnection(ConnStr)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSql, cnn)
                For intI As Integer = 0 To arrValue.Length - 1
                    cmd.Parameters.AddWithValue("p" & intI, arrValue(intI))
                Next
                Return CStr(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    Public Function Message(ByVal intNo As Integer) As String
        Return Scalar("SELECT msg FROM msgmf WHERE msgno = @p0", intNo)
    End Function

    Public Function MessageLine(ByVal dlg As Frmプリント範囲) As String
        Return dlg.CntFP.mcntFPstrMsg
    End Function
End Module
