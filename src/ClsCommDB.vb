Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Settings file, database connection, message table and CSV helper shared by the program.
''' </summary>
Public Class ClsCommDB
    '//初期設定 (INI\初期設定.xml)
    Public Structure Xml初期設定Data
        ''' <summary>
        ''' The structure's fields are read and written by XmlSerializer under their own names, so
        ''' renaming one changes its XML element name, and existing settings files would then leave
        ''' that field Nothing.
        ''' </summary>
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        ''' <summary>
        ''' Holds the connection string that pfcDBOpen hands to the Npgsql connection.
        ''' </summary>
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim XmlTotalPage As String
        Dim XmlDMType As String
    End Structure

    ''' <summary>
    ''' Base folder for the INI folder that holds the settings file; it must be set before pfc共通開始
    ''' or psb共通終了 is called.
    ''' </summary>
    Public mstrPATH As String
    Public Xml初期設定 As Xml初期設定Data
    ''' <summary>
    ''' The one shared connection; pfcDBOpen opens it, and other classes are given this same object
    ''' rather than a connection of their own.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
    ''' <summary>
    ''' Set by pfcGetSysdate as the database date's YYYYMMDD text converted to an integer.
    ''' </summary>
    Public mintSYSDATE As Integer
    ''' <summary>
    ''' HH24MISS converted to an integer, so a leading zero hour disappears: 09:05:07 becomes 90507.
    ''' </summary>
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' FncGET_MSG overwrites this only on success, so after a failed look-up it still holds the
    ''' previous message.
    ''' </summary>
    Public mstrMsg_1 As String = ""
    '//CSV書出し
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    ''' <summary>
    ''' Result code of pfcCSV_Write_Main, using the codes listed in that method's summary.
    ''' </summary>
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' One serializer serves both pfc共通開始 and psb共通終了, so the file is read and written with the
    ''' same element layout.
    ''' </summary>
    Private mSerializer As New XmlSerializer(GetType(Xml初期設定Data))
    ''' <summary>
    ''' CSV output uses Shift_JIS, while the settings file is read and written as UTF-8.
    ''' </summary>
    Private mShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Private Function fnc初期設定_File() As String
        ' The settings file is always <mstrPATH>\INI\初期設定.xml.
        Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
    End Function

    '''<summary>
    '''初期設定ファイルを読む。無い・読めない時は False
    '''</summary>
    Public Function pfc共通開始() As Boolean
        Try
            Using sr As New StreamReader(fnc初期設定_File(), System.Text.Encoding.UTF8)
                ' On any failure, such as a missing file or malformed XML, the exception is
                ' caught, the method returns False and Xml初期設定 keeps its earlier contents.
                Xml初期設定 = mSerializer.Deserialize(sr)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '''<summary>
    '''初期設定ファイルを書き戻す
    '''</summary>
    Public Sub psb共通終了()
        ' Append False replaces the whole file with the current structure; nothing is caught here,
        ' so IO errors reach the caller.
        Using sw As New StreamWriter(fnc初期設定_File(), False, System.Text.Encoding.UTF8)
            mSerializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    '''<summary>
    '''DB接続 (Xmlオラクル の接続文字列)
    '''</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' Any failure, such as a bad connection string or an unreachable server, returns False
            ' and drops the exception, so callers cannot tell the cause.
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '''<summary>
    '''DBの日付・時刻を取得する
    '''</summary>
    Public Sub pfcGetSysdate()
        ' Both columns come from the same now() in one statement, so the date and the time
        ' describe the same moment.
        Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using rdr = cmd.ExecuteReader()
                ' A SELECT with no FROM always yields exactly one row, so the result of Read is
                ' not checked.
                rdr.Read()
                mintSYSDATE = CInt(rdr.GetString(0))
                mintSYSDATE_Time = CInt(rdr.GetString(1))
            End Using
        End Using
    End Sub

    '''<summary>
    '''メッセージマスターから intFrom 番のメッセージを mstrMsg_1 に取得する
    '''</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        ' Only intFrom is used in the query; intTo plays no part in the result.
        Try
            Using cmd As New NpgsqlCommand("SELECT msg FROM msgmf WHERE msgno = @msgno", mcnnMate)
                cmd.Parameters.AddWithValue("msgno", intFrom)
                Dim objMsg As Object = cmd.ExecuteScalar()
                ' No matching row returns False; a row whose msg is NULL returns DBNull, whose
                ' ToString is empty, so that case sets an empty message and returns True.
                If objMsg Is Nothing Then Return False
                mstrMsg_1 = objMsg.ToString
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    '''<summary>
    '''保存ファイル名を選ばせる。キャンセルは Nothing
    '''</summary>
    Protected Overridable Function fncファイル名選択() As String
        ' Overridable, so a derived class can supply the file name differently; pfcCSV_Write_Main
        ' needs only a path, or Nothing for cancel.
        Using dlg As New SaveFileDialog
            dlg.Title = mstrCSV_Write_Title
            ' A folder that no longer exists is not passed on, and the dialog then opens in its
            ' default folder.
            If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
            dlg.FileName = mstrCSV_Write_Name
            dlg.Filter = mstrCSV_Write_Filter
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return dlg.FileName
        End Using
    End Function

    '''<summary>
    '''書出しファイル名取得 mintCSV_Write_Status 0:選択 1:キャンセル 2:拡張子違い 9:エラー
    '''</summary>
    Public Sub pfcCSV_Write_Main()
        Try
            Dim strFile As String = fncファイル名選択()
            If strFile Is Nothing Then
                mintCSV_Write_Status = 1
            ElseIf Not strFile.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                mintCSV_Write_Status = 2
            Else
                ' The file name and folder are stored only on success; after status 1 or 2 the
                ' previous name remains and pfcCSV_Write_Item would write to it.
                mstrCSV_Write_File_Name = strFile
                ' Remembering the folder makes the next dialog open where the last file was saved.
                mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
                mintCSV_Write_Status = 0
            End If
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    '''<summary>
    '''1行書出し (Shift_JIS)。blnAppend False で新規ファイル
    '''</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
        Try
            ' The file is opened and closed for every line, so the first call must pass blnAppend
            ' False to truncate it, and later calls True.
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mShift_JIS)
                sw.WriteLine(strText)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
