''' <summary>
''' The connection and common class that every master class is handed by the launcher's Load.
''' </summary>
Public Class ClsMasterBase
    ''' <summary>
    ''' Set by the caller; the master classes never open or close this connection, so it must
    ''' already be open when they query.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As ClsCommDB
End Class

'//Masters that the program hands the connection to but does not read.
Public Class ClsDbnri : Inherits ClsMasterBase : End Class
Public Class ClsBunri : Inherits ClsMasterBase : End Class
Public Class ClsBumon : Inherits ClsMasterBase : End Class
Public Class ClsTanto : Inherits ClsMasterBase : End Class
Public Class ClsSiire : Inherits ClsMasterBase : End Class
Public Class ClsMaker : Inherits ClsMasterBase : End Class
Public Class ClsSyohn : Inherits ClsMasterBase : End Class
Public Class ClsClass : Inherits ClsMasterBase : End Class
Public Class ClsRegmf : Inherits ClsMasterBase : End Class

''' <summary>
''' 店舗マスター (tenpo)
''' </summary>
Public Class ClsTenpo
    Inherits ClsMasterBase

    '''<summary>
    '''店舗名称。店舗が無い時は空文字
    '''</summary>
    Public Function fnc店舗名称_get(ByVal intKaisya As Integer, ByVal intTenpo As Integer) As String
        ' ExecuteScalar gives Nothing when no row matches; a NULL nm gives DBNull, whose ToString
        ' is also an empty string.
        Using cmd As New NpgsqlCommand("SELECT nm FROM tenpo WHERE kaisya = @kaisya AND tenpo = @tenpo", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", intKaisya)
            cmd.Parameters.AddWithValue("tenpo", intTenpo)
            Dim objNm As Object = cmd.ExecuteScalar()
            If objNm Is Nothing Then Return ""
            Return objNm.ToString
        End Using
    End Function
End Class

''' <summary>
''' 顧客マスター (kmf)
''' </summary>
Public Class ClsKmf
    Inherits ClsMasterBase

    ''' <summary>
    ''' One row of kmf, holding the key fields and the columns read by fnc顧客_get.
    ''' </summary>
    Public Structure udtKMF
        Dim mintKAISYA As Integer
        Dim mlngCD As Long
        Dim mintCHIKU As Integer
        Dim mstrNM As String
        Dim mstrADDR1 As String
        Dim mstrADDR2 As String
        Dim mstrADDR3 As String
        Dim mstrTEL As String
        Dim mintTENPO As Integer
        Dim mintUDATE As Integer
    End Structure
    ''' <summary>
    ''' A one-element array; every method here uses index 0 only.
    ''' </summary>
    Public mudtKMF(0) As udtKMF

    Public Sub sub顧客_Clear_All()
        ' ReDim without Preserve replaces element 0 with a fresh value (numbers 0, strings
        ' Nothing), so the key fields must be set after this call.
        ReDim mudtKMF(0)
    End Sub

    '''<summary>
    '''mudtKMF(0) の会社・顧客コードで1件読む。無い時は False
    '''</summary>
    Public Function fnc顧客_get() As Boolean
        ' The key is read from mudtKMF(0), and the row's columns are written back into the same
        ' element.
        Using cmd As New NpgsqlCommand("SELECT chiku, nm, addr1, addr2, addr3, tel, tenpo, udate FROM kmf WHERE kaisya = @kaisya AND cd = @cd", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mudtKMF(0).mintKAISYA)
            cmd.Parameters.AddWithValue("cd", mudtKMF(0).mlngCD)
            Using rdr = cmd.ExecuteReader()
                ' When no row matches, the fields other than the key keep whatever they held
                ' before.
                If Not rdr.Read() Then Return False
                With mudtKMF(0)
                    .mintCHIKU = rdr.GetInt32(0)
                    ' Every column must be non-NULL, because GetString and GetInt32 throw on a
                    ' NULL value instead of returning False.
                    .mstrNM = rdr.GetString(1)
                    .mstrADDR1 = rdr.GetString(2)
                    .mstrADDR2 = rdr.GetString(3)
                    .mstrADDR3 = rdr.GetString(4)
                    .mstrTEL = rdr.GetString(5)
                    .mintTENPO = rdr.GetInt32(6)
                    .mintUDATE = rdr.GetInt32(7)
                End With
                ' Only the first matching row is used.
                Return True
            End Using
        End Using
    End Function
End Class

''' <summary>
''' 名称マスター (sname)
''' </summary>
Public Class ClsSname
    Inherits ClsMasterBase

    ''' <summary>
    ''' Company whose names fncSQL_DataTable_Index_Get loads; set it before calling.
    ''' </summary>
    Public mintKaisya As Integer

    '''<summary>
    '''会社の名称を MAIN, SUB, NM, NM2 列に読み込む
    '''</summary>
    Public Sub fncSQL_DataTable_Index_Get(ByVal dtb As DataTable)
        Using cmd As New NpgsqlCommand("SELECT main, sub, nm, nm2 FROM sname WHERE kaisya = @kaisya", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mintKaisya)
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    ' Rows are added by position, so dtb must already have four columns in the
                    ' order MAIN, SUB, NM, NM2, accepting Int32, Int64, String, String; existing
                    ' rows are kept and new ones appended.
                    dtb.Rows.Add(rdr.GetInt32(0), rdr.GetInt64(1), rdr.GetString(2), rdr.GetString(3))
                End While
            End Using
        End Using
    End Sub
End Class

''' <summary>
''' システムマスター (systm)
''' </summary>
Public Class ClsSystm
    Inherits ClsMasterBase

    Public Structure udtSYSTM
        Dim mintKAISYA As Integer
        Dim mintHAJIME As Integer
        Dim mintSIME As Integer
    End Structure
    ''' <summary>
    ''' A one-element array, like ClsKmf's; the company key goes in element 0 before the read.
    ''' </summary>
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' Resets element 0, including the company, to zero.
        ReDim mudtSYSTM(0)
    End Sub

    '''<summary>
    '''mudtSYSTM(0) の会社で読む。戻り値は読めた件数
    '''</summary>
    Public Function fncシステム_get() As Integer
        Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @kaisya", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
            Using rdr = cmd.ExecuteReader()
                ' 0 means no systm row for the company; HAJIME and SIME then keep their earlier
                ' values.
                If Not rdr.Read() Then Return 0
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                Return 1
            End Using
        End Using
    End Function
End Class
