Imports System.IO
Imports System.Drawing.Printing
Imports System.Xml.Serialization

''' <summary>
''' Printer setting: pick an installed printer or type a name (blank: the default printer). OK saves
''' it as Xmlプリンター in the screen definition and sets gstrPrinterNm; Cancel changes nothing.
''' </summary>
Public Class FrmMT1051_設定
    Inherits Form

    Public cboプリンター As New ComboBox With {.Location = New Point(20, 40), .Width = 300}
    ''' <summary>
    ''' The DialogResult closes the form when it is shown with ShowDialog; the Click handler subOK
    ''' runs before the form closes.
    ''' </summary>
    Public btnOK As New Button With {.Text = "OK", .Location = New Point(140, 80), .DialogResult = DialogResult.OK}
    Public btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(230, 80), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = gstrPGMID & " 設定"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(340, 120)
        Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(20, 16), .AutoSize = True})
        Controls.AddRange(New Control() {cboプリンター, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        For Each strName As String In PrinterSettings.InstalledPrinters
            cboプリンター.Items.Add(strName)
        Next
        ' The combo accepts typed text, so the current name is kept even when it is not an
        ' installed printer.
        cboプリンター.Text = gstrPrinterNm
        AddHandler btnOK.Click, AddressOf subOK
    End Sub

    Private Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
        ' The definition file name is appended to gstrAPL_PATH as is, so any separator between
        ' them must already be in one of the two values.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New XmlSerializer(GetType(mFrmMT1051.XmlData))
        Dim xml As mFrmMT1051.XmlData
        ' The whole definition is read and written back, so settings other than the printer are
        ' kept; this file uses Shift_JIS, while the settings file uses UTF-8.
        Using sr As New StreamReader(strFile, sjis)
            xml = serializer.Deserialize(sr)
        End Using
        ' A blank name is saved as blank, which ClsDM_Print treats as the default printer.
        xml.Xmlプリンター = cboプリンター.Text.Trim
        Using sw As New StreamWriter(strFile, False, sjis)
            serializer.Serialize(sw, xml)
        End Using
        ' The global is updated only after the write, so an exception while reading or writing
        ' leaves gstrPrinterNm unchanged.
        gstrPrinterNm = xml.Xmlプリンター
    End Sub
End Class
