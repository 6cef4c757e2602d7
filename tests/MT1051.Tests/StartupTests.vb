''' <summary>Start-up through mFrmMT1051's Load and Shown, and Load's error paths.</summary>
Public Class StartupTests
    <Fact>
    Public Sub Start_OpensDialogWithSettingsAndDatabaseDate_ThenReadsTheWrittenDefinition()
        FreshData()
        Dim strHeader As String = Nothing
        RunProgram(Sub(dlg)
                       Assert.True(dlg.Visible)
                       strHeader = dlg.CntHP.mcntHP_NAME(4) & "/" & dlg.CntHP.mcntHP_NAME(6) & "/" & dlg.CntHP.mcntHP_NAME(8)
                   End Sub)
        Assert.Equal("1/1/00001", strHeader)
        Assert.Equal(Scalar("SELECT to_char(now(), 'YYYYMMDD')"), CStr(gintSTART_Date))
        Assert.Equal(99999, gintIni処理店舗)
        Assert.True(File.Exists(DefFile))

        '//The next start reads the file: a changed caption and a hidden item show.
        Dim strDef As String = File.ReadAllText(DefFile, Sjis)
        strDef = strDef.Replace("店舗コード*:", "店コード:").Replace("<Xml年月>Dummy,基準年月*:     ,0001", "<Xml年月>Dummy,基準年月*:     ,0000")
        File.WriteAllText(DefFile, strDef, Sjis)
        RunProgram(Sub(dlg)
                       Assert.Contains(dlg.Controls.OfType(Of Label), Function(l) l.Text = "店コード:" And l.Visible)
                       Assert.False(dlg.txt年月From.Visible)
                       Assert.True(dlg.txt日付From.Visible)
                   End Sub)
    End Sub
End Class

''' <summary>
''' Load's failures end the process (End), so these run the program as a process of its own in a
''' copy of its folder, answer its message box with Enter (xdotool) and wait for it to end.
''' </summary>
Public Class StartupErrorTests
    Private Function CopyProgram() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "mt1051-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each strFile As String In Directory.GetFiles(strBin, "*.dll").Concat(Directory.GetFiles(strBin, "MT1051.exe*"))
            File.Copy(strFile, Path.Combine(strDir, Path.GetFileName(strFile)))
        Next
        File.Copy(Path.Combine(strBin, "INI", "初期設定.xml"), Path.Combine(strDir, "INI", "初期設定.xml"))
        Return strDir
    End Function

    Private Function Run(ByVal strCmd As String) As String
        Using prc As Process = Process.Start(New ProcessStartInfo("bash", "-c """ & strCmd & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim strOut As String = prc.StandardOutput.ReadToEnd()
            prc.WaitForExit()
            Return strOut.Trim
        End Using
    End Function

    ''' <summary>Starts it, answers the message box titled MT1051, and returns whether it ended cleanly.</summary>
    Private Function StartAndAnswer(ByVal strDir As String) As Boolean
        Using prc As Process = Process.Start(New ProcessStartInfo("mono", "MT1051.exe") With {.WorkingDirectory = strDir, .UseShellExecute = False})
            Assert.Equal("shown", Run("xdotool search --sync --name '^MT1051$' >/dev/null && echo shown"))
            Assert.Equal("", Run("xdotool search --name 'MT1051お買上' || true"))
            Run("xdotool key Return")
            Dim blnEnded As Boolean = prc.WaitForExit(20000)
            If Not blnEnded Then prc.Kill()
            Return blnEnded AndAlso prc.ExitCode = 0
        End Using
    End Function

    <Fact>
    Public Sub NoSettingsFile_ShowsMessageAndEnds()
        Dim strDir As String = CopyProgram()
        File.Delete(Path.Combine(strDir, "INI", "初期設定.xml"))
        Assert.True(StartAndAnswer(strDir))
        Assert.False(File.Exists(Path.Combine(strDir, "INI", "MT1051_お買上フォローリスト.xml")))
    End Sub

    <Fact>
    Public Sub DatabaseDown_ShowsMessageAndEnds()
        Dim strDir As String = CopyProgram()
        Dim strSettings As String = Path.Combine(strDir, "INI", "初期設定.xml")
        File.WriteAllText(strSettings, File.ReadAllText(strSettings).Replace("Port=5432", "Port=1"))
        Assert.True(StartAndAnswer(strDir))
        Assert.False(File.Exists(Path.Combine(strDir, "INI", "MT1051_お買上フォローリスト.xml")))
    End Sub

    <Fact>
    Public Sub BrokenDefinitionRecord_ShowsMessage90AndEnds()
        '//A definition written by a first start, with one record cut short
        FreshData()
        RunProgram(Sub(dlg)
                   End Sub)
        Dim strDir As String = CopyProgram()
        Dim strDef As String = File.ReadAllText(DefFile, Sjis)
        Dim intAt As Integer = strDef.IndexOf("<Xml日付>") + "<Xml日付>".Length
        strDef = strDef.Substring(0, intAt) & "Dummy,日付" & strDef.Substring(strDef.IndexOf("</Xml日付>"))
        File.WriteAllText(Path.Combine(strDir, "INI", "MT1051_お買上フォローリスト.xml"), strDef, Sjis)
        Assert.True(StartAndAnswer(strDir))
    End Sub
End Class
