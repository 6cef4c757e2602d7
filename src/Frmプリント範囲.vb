''' <summary>
''' Print-range dialog. The launcher hands it the screen definitions, then every job starts from
''' its function keys (Frmプリント範囲_Out). It lays itself out from the definitions when it opens
''' and checks each entry when the box is left.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    ''' <summary>
    ''' Raised from OnShown after the form is on screen.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    ''' <summary>
    ''' Carries the key number, 1 to 24, of every enabled key except 13, which the form handles
    ''' itself.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)

    ''' <summary>
    ''' Definition file name relative to the application path; the printer-setting form reads and
    ''' rewrites it.
    ''' </summary>
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    ''' <summary>
    ''' Indexed 1 to 15 in the order of mstr項目名 and read in OnLoad, so it must be filled before the
    ''' form loads.
    ''' </summary>
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Index 1 to 24 enables the key of the same number; a False key is ignored from both keyboard
    ''' and button.
    ''' </summary>
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' True while at least one shown box fails its check; subTxt_Leave keeps it current.
    ''' </summary>
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As ClsCommDB

    Public CntHP As New CntHP
    Public CntFP As New CntFP
    '//項目 1..15 (ModMT1051 の C_店舗..C_レジ の順)
    Private ReadOnly mstr項目名() As String = {"", "店舗", "年月", "日付", "大分類", "分類", "部門", "仕入先", "メーカー", "商品", "得意先", "担当者", "クラス", "委託", "レポート", "レジ"}
    ''' <summary>
    ''' Arrays 0 to 15, with slot 0 unused, so an index matches its item number.
    ''' </summary>
    Private mtxtFrom(15), mtxtTo(15) As NnsTextBox.NnsTextBox
    Private mlblName(15), mlblNmFrom(15), mlblNote(15) As Label
    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As NnsTextBox.NnsTextBox
    Public txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To As NnsTextBox.NnsTextBox
    Public txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To As NnsTextBox.NnsTextBox
    Public txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As NnsTextBox.NnsTextBox
    Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
    Public lbl分類, lbl分類NmFrom, lbl分類Note, lbl部門, lbl部門NmFrom, lbl部門Note As Label
    Public lbl商品, lbl商品NmFrom, lbl商品Note, lblレポート As Label
    Public cbo分類From As New ComboBox, cbo部門From As New ComboBox, Cbo商品From As New ComboBox
    '//チェックボックス グループ1、ラジオボックス グループ1..3 (各 1..6)
    Private mgbx(3) As GroupBox
    Private mchk1(6) As CheckBox
    Private mrbn(3, 6) As RadioButton
    Public chk1_1, chk1_2 As CheckBox
    Public rbn1_1, rbn1_2, rbn3_1, rbn3_2, rbn3_3 As RadioButton

    Public Sub New()
        Text = gstrPGMID
        ' KeyPreview lets OnKeyDown see F-keys even when a text box has focus.
        KeyPreview = True
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(1000, 700)
        Controls.Add(CntHP)
        Controls.Add(CntFP)
        AddHandler CntFP.FKeyClick, AddressOf subFkey処理
        For intI As Integer = 1 To 15
            ' Names are built from the item list, so item 1 gets "txt店舗From" and "txt店舗To".
            mtxtFrom(intI) = New NnsTextBox.NnsTextBox With {.Name = "txt" & mstr項目名(intI) & "From"}
            mtxtTo(intI) = New NnsTextBox.NnsTextBox With {.Name = "txt" & mstr項目名(intI) & "To"}
            mlblName(intI) = New Label With {.AutoSize = True}
            mlblNmFrom(intI) = New Label With {.AutoSize = True}
            mlblNote(intI) = New Label With {.AutoSize = True}
            AddHandler mtxtFrom(intI).Leave, AddressOf subTxt_Leave
            AddHandler mtxtTo(intI).Leave, AddressOf subTxt_Leave
            Controls.AddRange(New Control() {mlblName(intI), mtxtFrom(intI), mtxtTo(intI), mlblNmFrom(intI), mlblNote(intI)})
        Next
        ' The named fields point at the same controls as the arrays, so code using either sees the
        ' same boxes.
        txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1) : txt年月From = mtxtFrom(2) : txt年月To = mtxtTo(2)
        txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3) : txt大分類From = mtxtFrom(4) : txt大分類To = mtxtTo(4)
        txt分類From = mtxtFrom(5) : txt分類To = mtxtTo(5) : txt部門From = mtxtFrom(6) : txt部門To = mtxtTo(6)
        txt仕入先From = mtxtFrom(7) : txt仕入先To = mtxtTo(7) : txtメーカーFrom = mtxtFrom(8) : txtメーカーTo = mtxtTo(8)
        txt商品From = mtxtFrom(9) : txt商品To = mtxtTo(9) : txt得意先From = mtxtFrom(10) : txt得意先To = mtxtTo(10)
        txt担当者From = mtxtFrom(11) : txt担当者To = mtxtTo(11) : txtクラスFrom = mtxtFrom(12) : txtクラスTo = mtxtTo(12)
        txt委託From = mtxtFrom(13) : txt委託To = mtxtTo(13) : txtレポートFrom = mtxtFrom(14) : txtレポートTo = mtxtTo(14)
        txtレジFrom = mtxtFrom(15) : txtレジTo = mtxtTo(15)
        lbl分類 = mlblName(5) : lbl分類NmFrom = mlblNmFrom(5) : lbl分類Note = mlblNote(5)
        lbl部門 = mlblName(6) : lbl部門NmFrom = mlblNmFrom(6) : lbl部門Note = mlblNote(6)
        lbl商品 = mlblName(9) : lbl商品NmFrom = mlblNmFrom(9) : lbl商品Note = mlblNote(9)
        lblレポート = mlblName(14)
        Controls.AddRange(New Control() {cbo分類From, cbo部門From, Cbo商品From})
        For intG As Integer = 0 To 3
            mgbx(intG) = New GroupBox
            Controls.Add(mgbx(intG))
            For intN As Integer = 1 To 6
                ' Per-pass copies, so each lambda reports its own group and button.
                Dim intGroup As Integer = intG, intNo As Integer = intN
                If intG = 0 Then
                    mchk1(intN) = New CheckBox With {.AutoSize = True, .Name = "chk1_" & intN}
                    mgbx(intG).Controls.Add(mchk1(intN))
                Else
                    mrbn(intG, intN) = New RadioButton With {.AutoSize = True, .Name = "rbn" & intG & "_" & intN}
                    ' CheckedChanged fires for the button turning on and for the one turning off,
                    ' so one change in a group calls subRbn_Changed twice.
                    AddHandler mrbn(intG, intN).CheckedChanged, Sub() subRbn_Changed(intGroup, intNo)
                    mgbx(intG).Controls.Add(mrbn(intG, intN))
                End If
            Next
        Next
        chk1_1 = mchk1(1) : chk1_2 = mchk1(2)
        rbn1_1 = mrbn(1, 1) : rbn1_2 = mrbn(1, 2) : rbn3_1 = mrbn(3, 1) : rbn3_2 = mrbn(3, 2) : rbn3_3 = mrbn(3, 3)
    End Sub

    '''<summary>
    '''画面定義からの配置
    '''</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' The operator is copied when the form loads; the 13 key can later change this copy.
        glngIni担当者 = ModMT1051_Main.glngIni担当者
        For intI As Integer = 1 To 15
            With gudt項目Data(intI)
                Dim blnShow As Boolean = .mintFlag = 1
                mlblName(intI).Text = .mstrName.Trim
                ' The caption sits 180 pixels left of the From box and 3 lower, to line up with
                ' the box text.
                mlblName(intI).Location = New Point(.mintPosX - 180, .mintPosY + 3)
                mtxtFrom(intI).Location = New Point(.mintPosX, .mintPosY)
                ' Width grows with the maximum bytes, with a floor of 60: 4 bytes gives 52, raised
                ' to 60, and 8 gives 92.
                mtxtFrom(intI).Width = Math.Max(60, 12 + .mintNnsMaxByte * 10)
                mtxtTo(intI).Location = New Point(mtxtFrom(intI).Right + 20, .mintPosY)
                mtxtTo(intI).Width = mtxtFrom(intI).Width
                mtxtFrom(intI).Text = .mlngInitFrom.ToString
                mtxtTo(intI).Text = .mlngInitTo.ToString
                mtxtFrom(intI).TabIndex = .mintIndex
                mtxtTo(intI).TabIndex = .mintIndex
                ' The name label follows the To box when To is used, otherwise the From box.
                Dim intRight As Integer = If(.mintToTxtFlag = 1, mtxtTo(intI).Right, mtxtFrom(intI).Right)
                mlblNmFrom(intI).Location = New Point(intRight + 10, .mintPosY + 3)
                mlblNote(intI).Text = .mstrNoteContents.Trim
                mlblNote(intI).Location = New Point(intRight + 120, .mintPosY + 3)
                For Each ctl As Control In New Control() {mlblName(intI), mtxtFrom(intI), mlblNmFrom(intI), mlblNote(intI)}
                    ctl.Visible = blnShow
                Next
                ' The To box needs both the item shown and ToTxtFlag 1.
                mtxtTo(intI).Visible = blnShow And .mintToTxtFlag = 1
            End With
        Next
        ' Each combo sits 80 pixels right of the left edge of its row's note label.
        cbo分類From.Location = New Point(mlblNote(5).Left + 80, gudt項目Data(5).mintPosY)
        cbo部門From.Location = New Point(mlblNote(6).Left + 80, gudt項目Data(6).mintPosY)
        Cbo商品From.Location = New Point(mlblNote(9).Left + 80, gudt項目Data(9).mintPosY)
        ' The check-box group takes its layout from element 1 of its array, and radio groups 1 to
        ' 3 from the matching elements.
        subボックス配置(0, gudtチェックボックス項目Data(1))
        For intG As Integer = 1 To 3
            subボックス配置(intG, gudtラジオボックス項目Data(intG))
        Next
        ' Base OnLoad runs after layout, so Load handlers see controls already placed.
        MyBase.OnLoad(e)
    End Sub

    Private Sub subボックス配置(ByVal intG As Integer, ByVal udt As udtボックス項目Data)
        With udt
            mgbx(intG).Text = .mstrGbxNm.Trim
            mgbx(intG).Location = New Point(.mintLocationX, .mintLocationY)
            mgbx(intG).Size = New Size(.mintSizeWidth, .mintSizeHeight)
            mgbx(intG).Visible = .mintFlag = 1
            ' These arrays are indexed 0 to 5 for buttons 1 to 6, hence intN - 1 below.
            Dim arrFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
            Dim arrX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
            Dim arrY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
            Dim arrNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}
            Dim arrChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}
            For intN As Integer = 1 To 6
                Dim btn As ButtonBase = If(intG = 0, CType(mchk1(intN), ButtonBase), mrbn(intG, intN))
                btn.Text = arrNm(intN - 1).Trim
                btn.Location = New Point(arrX(intN - 1), arrY(intN - 1))
                btn.Visible = arrFlag(intN - 1)
                ' Checking a radio button unchecks its siblings in the same GroupBox, so when
                ' several flags are True the last one wins; these changes also raise the Rbn
                ' events during Load.
                If intG = 0 Then mchk1(intN).Checked = arrChk(intN - 1) Else mrbn(intG, intN).Checked = arrChk(intN - 1)
            Next
        End With
    End Sub

    Private Sub subRbn_Changed(ByVal intG As Integer, ByVal intN As Integer)
        If intG = 1 Then
            ' Group 1 always passes 1 rather than the button number, and group 2 raises nothing.
            RaiseEvent Frmプリント範囲_Rbn1Chg(1)
        ElseIf intG = 3 Then
            RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        ' The base call comes first, so Shown handlers run before ShownGo.
        MyBase.OnShown(e)
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    '''<summary>
    '''Fkey() をキーボタンに反映する
    '''</summary>
    Public Sub subFkey_Function()
        For intI As Integer = 1 To 24
            ' Index 0 of Fkey is ignored, because buttons run from 1 to 24.
            CntFP.mbtnF(intI).Enabled = Fkey(intI)
        Next
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' F1 to F12 are consecutive key codes, so Shift+F5 gives 5 + 12 = 17; marking the key
        ' handled keeps the text box from receiving it.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            e.SuppressKeyPress = True
            subFkey処理(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
        MyBase.OnKeyDown(e)
    End Sub

    '''<summary>
    '''ファンクションキー・キーボタン 13:担当者変更 それ以外は呼び出し元へ
    '''</summary>
    Private Sub subFkey処理(ByVal intKey As Integer)
        ' Disabled keys are ignored here, which covers the keyboard path as well as the buttons.
        If Not Fkey(intKey) Then Exit Sub
        ' A key pressed from the keyboard does not fire Leave, so the check and copy run first,
        ' and mblnERR_On is current before the key is handled.
        If TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then subTxt_Leave(ActiveControl, EventArgs.Empty)
        If intKey = 13 Then
            sub担当者変更()
        Else
            RaiseEvent Frmプリント範囲_Out(intKey)
            '//Back from a window that the key opened, the keys come here again
            If Visible And ActiveControl IsNot Nothing Then
                Activate()
                ActiveControl.Focus()
            End If
        End If
    End Sub

    Private Sub sub担当者変更()
        ' InputBox returns an empty string on cancel, which the next line treats as no change; the
        ' default is the current code padded to five digits.
        Dim strCode As String = InputBox("担当者コードを入力してください。", Text, Format(glngIni担当者, "00000")).Trim
        ' Only 1 to 9 digits are accepted, which always fits a Long; "12a" and "-5" are rejected.
        If strCode = "" Or strCode Like "*[!0-9]*" Or Len(strCode) > 9 Then Exit Sub
        glngIni担当者 = CLng(strCode)
        ' Slot 8 is the operator value in the header.
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        CntHP.mcntHP_Disp()
    End Sub

    '''<summary>
    '''入力値 (日付・年月は / を除く)。数字でない時は Nothing
    '''</summary>
    Private Function fnc入力値(ByVal intI As Integer, ByVal txt As TextBox) As Long?
        Dim strValue As String = txt.Text.Trim
        ' For items 2 and 3, slashes are dropped, so a value typed with separators is compared as
        ' its digits alone.
        If intI = 2 Or intI = 3 Then strValue = Replace(strValue, "/", "")
        ' Up to 18 digits always fits a Long; signs, spaces and decimal points are rejected.
        If strValue = "" Or strValue Like "*[!0-9]*" Or Len(strValue) > 18 Then Return Nothing
        Return CLng(strValue)
    End Function

    '''<summary>
    '''1 ボックスのチェック: 数字、InitFrom..InitTo、From ≦ To
    '''</summary>
    Private Function fnc項目チェック(ByVal intI As Integer, ByVal txt As TextBox) As Boolean
        Dim lngValue As Long? = fnc入力値(intI, txt)
        With gudt項目Data(intI)
            ' The range is inclusive: with InitFrom 0 and InitTo 999, "999" passes, while "1000"
            ' and an empty box fail.
            If lngValue Is Nothing OrElse lngValue < .mlngInitFrom OrElse lngValue > .mlngInitTo Then Return False
        End With
        Dim lngFrom As Long? = fnc入力値(intI, mtxtFrom(intI))
        Dim lngTo As Long? = fnc入力値(intI, mtxtTo(intI))
        ' Order is checked only when both boxes parse; an invalid partner is reported when the
        ' loop reaches that box itself.
        Return lngFrom Is Nothing OrElse lngTo Is Nothing OrElse lngFrom <= lngTo
    End Function

    Private Function fnc表示中(ByVal intI As Integer, ByVal blnTo As Boolean) As Boolean
        With gudt項目Data(intI)
            ' The From box's Enabled state governs both boxes of the item.
            Return .mintFlag = 1 And mtxtFrom(intI).Enabled And (Not blnTo Or .mintToTxtFlag = 1)
        End With
    End Function

    '''<summary>
    '''ボックスを離れた時: CopyFlag の写し、表示中の全ボックスのチェック。エラーの時は最初のエラーの
    '''ボックスを選び、その Memo1 を出す (2 つのエラーの間でフォーカスが行き来しないように)
    '''</summary>
    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' IndexOf gives -1 for the array that does not hold sender, so Max picks the item number
        ' from the other.
        Dim intI As Integer = Math.Max(Array.IndexOf(mtxtFrom, sender), Array.IndexOf(mtxtTo, sender))
        With gudt項目Data(intI)
            Dim lngValue As Long? = fnc入力値(intI, sender)
            If .mintCopyFlag = 1 And sender Is mtxtFrom(intI) Then
                ' With InitFrom 0 and InitTo 999, leaving From at "0" sets To to "999", "25"
                ' copies "25", and a non-numeric From leaves To alone, because a comparison with
                ' Nothing is not True.
                If lngValue = .mlngInitFrom Then
                    mtxtTo(intI).Text = .mlngInitTo.ToString
                ElseIf lngValue IsNot Nothing Then
                    mtxtTo(intI).Text = CType(sender, TextBox).Text
                End If
            End If
        End With
        ' The earlier state decides whether the message must be cleared once no error remains.
        Dim blnWasErr As Boolean = mblnERR_On
        Dim txtErr As TextBox = Nothing
        ' Boxes are scanned in item order, From before To, and only the first failure is kept, so
        ' focus always goes to the same box.
        For intJ As Integer = 1 To 15
            For Each txt As TextBox In {mtxtFrom(intJ), mtxtTo(intJ)}
                If txtErr Is Nothing AndAlso fnc表示中(intJ, txt Is mtxtTo(intJ)) AndAlso Not fnc項目チェック(intJ, txt) Then
                    txtErr = txt
                    CntFP.mcntFPstrMsg = gudt項目Data(intJ).mstrMemo1.Trim
                End If
            Next
        Next
        mblnERR_On = txtErr IsNot Nothing
        If mblnERR_On Then
            CntFP.cntsubFP_Disp(5)
            ' BeginInvoke delays the focus change until this Leave handler and the focus move in
            ' progress have finished.
            BeginInvoke(New MethodInvoker(Sub()
                                              txtErr.Focus()
                                              txtErr.SelectAll()
                                          End Sub))
        ElseIf blnWasErr Then
            ' Cleared only when an error has just gone away, so a message set by other code is not
            ' wiped on every Leave.
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
        End If
    End Sub
End Class
