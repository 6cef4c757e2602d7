''' <summary>
''' Function-key panel of the print-range dialog: message line, progress bar and the key buttons
''' (row 1 F1-F12, row 2 Shift+F1-F12 as keys 13-24).
''' </summary>
Public Class CntFP
    Inherits Panel

    ''' <summary>
    ''' Arrays run 0 to 24; buttons use 1 to 24 (1-12 F1-F12, 13-24 Shift+F1-F12) and index 0 is
    ''' unused.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    ''' <summary>
    ''' Element 0 is the bar's maximum and element 1 its current value.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer
    Public mbtnF(24) As Button
    ''' <summary>
    ''' Raised with the key number, 1 to 24, of the button that was clicked.
    ''' </summary>
    Public Event FKeyClick(ByVal intKey As Integer)

    Private mlblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(990, 22), .ForeColor = Color.DarkRed}
    Private mPbar As New ProgressBar With {.Location = New Point(4, 26), .Size = New Size(990, 12)}

    Public Sub New()
        Dock = DockStyle.Bottom
        ' 112 fits the message line, the bar and two rows of buttons: the second row starts at 78
        ' and is 34 high.
        Height = 112
        Controls.Add(mlblMsg)
        Controls.Add(mPbar)
        For intI As Integer = 1 To 24
            ' A fresh variable for each pass, so each click lambda raises its own key number
            ' rather than the loop's final value.
            Dim intKey As Integer = intI
            ' Key 14 lands in column (13 Mod 12) = 1 and row 13 \ 12 = 1, that is at (87, 78).
            mbtnF(intI) = New Button With {.Size = New Size(80, 34), .Location = New Point(4 + ((intI - 1) Mod 12) * 83, 42 + ((intI - 1) \ 12) * 36)}
            AddHandler mbtnF(intI).Click, Sub() RaiseEvent FKeyClick(intKey)
            Controls.Add(mbtnF(intI))
        Next
        ' Starting from empty names means the first cntsubFP_Disp(1) hides every button until the
        ' caller names it.
        mcntFP_Init()
    End Sub

    ''' <summary>
    ''' Clears only the arrays and the message; the screen does not change until cntsubFP_Disp is
    ''' called.
    ''' </summary>
    Public Sub mcntFP_Init()
        For intI As Integer = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
    End Sub

    '''<summary>
    '''表示 1:キー 5:メッセージ 6:プログレスバー
    '''</summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)
        Select Case intType
            Case 1
                For intI As Integer = 1 To 24
                    mbtnF(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    mbtnF(intI).BackColor = mcntFPcolBColor(intI)
                    mbtnF(intI).ForeColor = mcntFPcolFColor(intI)
                    ' A key is shown only when its second-line name is non-empty.
                    mbtnF(intI).Visible = mcntFPstrB_NAME(intI) <> ""
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh paints at once, so the message appears even while long work keeps the
                ' message loop busy.
                mlblMsg.Refresh()
            Case 6
                ' Maximum is set before Value and both are clamped, because ProgressBar rejects a
                ' Value outside its range: max -5 becomes 0, and value 150 with max 100 becomes
                ' 100.
                mPbar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mPbar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mPbar.Maximum)
                mPbar.Refresh()
        End Select
    End Sub
End Class
