''' <summary>The print-range dialog with the launcher's handlers.</summary>
Public Class DialogTests
    <Fact>
    Public Sub Radios_SetFlagsCaptionAndScope()
        FreshData()
        RunProgram(Sub(dlg)
                       ' Every radio group starts on option 1: quantity mode with the 分類 boxes
                       ' shown.
                       Assert.Equal(1, gintRbnFlag1)
                       Assert.Equal("数量", dlg.lblレポート.Text)
                       Assert.Equal(1, gintRbnFlag2)
                       Assert.True(dlg.txt分類From.Visible)
                       ' Checking a radio updates the flags and caption at once; 部門 scope shows
                       ' the 部門 boxes and hides the 分類 and 商品 boxes.
                       dlg.rbn1_2.Checked = True
                       Assert.Equal(2, gintRbnFlag1)
                       Assert.Equal("金額", dlg.lblレポート.Text)
                       dlg.rbn3_2.Checked = True
                       Assert.Equal(2, gintRbnFlag2)
                       Assert.True(dlg.txt部門From.Visible)
                       Assert.False(dlg.txt分類From.Visible Or dlg.txt商品From.Visible)
                   End Sub)
    End Sub

    <Fact>
    Public Sub EntryRules_SetErrorShowMemoAndStopTheKeys()
        FreshData()
        RunProgram(Sub(dlg)
                       ' Item 1 is the store range, and its memo is the message shown for a bad
                       ' store entry.
                       Dim strMemo As String = gudt項目Data(1).mstrMemo1.Trim
                       Dim Check = Sub(txt As TextBox, strValue As String, blnErr As Boolean)
                                       Enter(dlg, txt, strValue)
                                       Assert.True(dlg.mblnERR_On = blnErr, txt.Name & "=" & strValue)
                                   End Sub
                       Check(dlg.txt店舗From, "abc", True)
                       Assert.Equal(strMemo, MessageLine(dlg))
                       ' F8 with an entry error pending shows Message(17) instead of running.
                       dlg.CntFP.mbtnF(8).PerformClick()
                       Assert.Equal(Message(17), MessageLine(dlg))
                       '//CopyFlag: From is copied to To, and back at its initial value To returns
                       Check(dlg.txt店舗From, "5", False)
                       Assert.Equal("5", dlg.txt店舗To.Text)
                       Assert.Equal("", MessageLine(dlg))
                       ' A To value below From is an error, and so is 100000, which is above the
                       ' store range.
                       Check(dlg.txt店舗To, "3", True)
                       Check(dlg.txt店舗To, "100000", True)
                       Check(dlg.txt店舗To, "9", False)
                       ' Putting From back to its initial 0 also returns To to its initial 99999.
                       Check(dlg.txt店舗From, "0", False)
                       Assert.Equal("99999", dlg.txt店舗To.Text)
                       Check(dlg.txt日付From, "2026/12/01", False)
                       ' An empty 委託 count is an error.
                       Check(dlg.txt委託From, "", True)
                       '//A hidden box is not checked
                       Check(dlg.txt分類From, "x", True)
                       ' Option 3 hides the 分類 box, so its bad value x no longer keeps the error
                       ' on.
                       dlg.rbn3_3.Checked = True
                       Check(dlg.txt委託From, "3", False)
                   End Sub)
    End Sub

    <Fact>
    Public Sub FunctionKeys_CheckTheBoxBeingEdited_ShiftF1ChangesTheOperator()
        FreshData()
        ' This is the answer to the Shift+F1 prompt; the header then shows the operator padded to
        ' five digits.
        InputAnswer = "7"
        RunProgram(Sub(dlg)
                       Dim Key = Sub(strKey As String)
                                     ' xdotool sends real key presses so the form's own key
                                     ' handling runs. The loop of 20 waits of 50 ms gives it about
                                     ' a second to process them.
                                     Process.Start("xdotool", "key " & strKey).WaitForExit()
                                     For intI As Integer = 1 To 20
                                         Threading.Thread.Sleep(50)
                                         Application.DoEvents()
                                     Next
                                 End Sub
                       dlg.Activate()
                       dlg.txt委託From.Focus()
                       dlg.txt委託From.Text = "abc"
                       Key("F8")
                       Assert.True(dlg.mblnERR_On)
                       Assert.Equal(Message(17), MessageLine(dlg))
                       Key("shift+F1")
                       Assert.Equal("00007", dlg.CntHP.mcntHP_NAME(8))
                   End Sub)
        '//F1 saves the operator
        Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(SettingsFile))
    End Sub

    <Fact>
    Public Sub CommandLine_PicksRadioGroup2Option_WhenGroupIsOn()
        FreshData()
        RunProgram(Sub(dlg)
                   End Sub)
        ' The definition file is Shift-JIS; this edit turns the flag of radio group 2 from 0 to 1
        ' between the two starts.
        File.WriteAllText(DefFile, File.ReadAllText(DefFile, Sjis).Replace("<Xmlラジオ2>　   Dummy,0", "<Xmlラジオ2>　   Dummy,1"), Sjis)
        '//The test host's command line is not a number: option 6
        RunProgram(Sub(dlg)
                       ' Controls.Find with True also searches nested containers.
                       Assert.True(DirectCast(dlg.Controls.Find("rbn2_6", True)(0), RadioButton).Checked)
                   End Sub)
    End Sub
End Class
