Imports System.Text

''' <summary>
''' Aggregation form: ShowDialog runs one grouped query on urtzm for the company with the
''' parameters the caller set, leaves the rows in gudtOutTable_1 and closes itself.
''' </summary>
Public Class Frm集計明細
    Inherits Form

    ''' <summary>
    ''' intGroup gives the column's place among the grouping keys, counting from 0, and -1 leaves
    ''' the column out. With blnWhereFlag set, only rows whose column lies between lngFrom and lngTo
    ''' are kept, both ends included.
    ''' </summary>
    Public Structure udtPara基本
        Dim intGroup As Integer
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
    End Structure
    Public Structure udtPara取得
        Dim blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Dim strHinto As String
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    ''' <summary>
    ''' Each array is indexed like mstr列, so gPara基本(3) drives tenpo and gPara基本(12) drives kyaku.
    ''' Index 0 and the blank entries are never read by the query.
    ''' </summary>
    Public gPara基本(20) As udtPara基本
    Public gPara取得(60) As udtPara取得
    Public gPara明細(20) As udtPara取得
    Public gParaヒント(10) As udtParaヒント
    Public gudtOutTable_1 As New DataTable

    '//gPara基本 の番号 → urtzm の列、結果の列名
    Private Shared ReadOnly mstr列() As String = {"", "hiduke", "", "tenpo", "dbnri", "bunri", "bumon", "siire", "maker", "class", "syohn", "tanto", "kyaku", "", "", "", "", "", "", "", "regi"}
    ''' <summary>
    ''' Same positions as mstr列; these aliases become the column names of gudtOutTable_1, e.g. index
    ''' 12 yields GKAYKU.
    ''' </summary>
    Private Shared ReadOnly mstr別名() As String = {"", "GHIDUKE", "", "GTENPO", "GDBNRI", "GBUNRI", "GBUMON", "GSIIRE", "GMAKER", "GCLASS", "GSYOHN", "GTANTO", "GKAYKU", "", "", "", "", "", "", "", "GREGI"}

    Public Sub New()
        Text = "集計"
        ShowInTaskbar = False
        subPara_new()
    End Sub

    '''<summary>
    '''パラメータのクリア (集計キー無し、範囲無し)
    '''</summary>
    Public Sub subPara_new()
        ' ReDim discards every earlier setting and leaves intGroup at 0 on all entries, which
        ' would make every column a key; the loop below sets -1 to prevent that.
        ReDim gPara基本(20), gPara取得(60), gPara明細(20), gParaヒント(10)
        For intI As Integer = 0 To 20
            gPara基本(intI).intGroup = -1
        Next
    End Sub

    '//Shown is raised on the first show only: each ShowDialog makes the form visible
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' Posting the query lets the modal loop of ShowDialog start first; the Close at the end of
        ' sub集計 then ends that loop and returns to the caller.
        If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub集計))
    End Sub

    Private Sub sub集計()
        Dim sbSelect As New StringBuilder("SELECT" & gParaヒント(4).strHinto & " ")
        Dim sbWhere As New StringBuilder(" FROM urtzm WHERE kaisya = @kaisya")
        Dim lstGroup As New List(Of String)
        Using cmd As New NpgsqlCommand With {.Connection = gcnnMate}
            ' Rows are always limited to the company in gintIni会社.
            cmd.Parameters.AddWithValue("kaisya", gintIni会社)
            For intI As Integer = 1 To 20
                If mstr列(intI) = "" Then Continue For
                If gPara基本(intI).blnWhereFlag Then
                    ' Each range gets its own parameter pair named after the index, e.g. index 3
                    ' adds tenpo BETWEEN @f3 AND @t3.
                    sbWhere.Append(" AND " & mstr列(intI) & " BETWEEN @f" & intI & " AND @t" & intI)
                    cmd.Parameters.AddWithValue("f" & intI, gPara基本(intI).lngFrom)
                    cmd.Parameters.AddWithValue("t" & intI, gPara基本(intI).lngTo)
                End If
            Next
            '//集計キーは intGroup の順
            For intOrder As Integer = 0 To 20
                ' Scanning every index for each order value from 0 to 20 puts the keys in intGroup
                ' order, not index order. With 3 set to 0 and 12 set to 1, the select list starts
                ' with tenpo AS GTENPO, then kyaku AS GKAYKU. Equal intGroup values are taken in
                ' index order, and values above 20 are never picked.
                For intI As Integer = 1 To 20
                    If mstr列(intI) <> "" And gPara基本(intI).intGroup = intOrder Then
                        sbSelect.Append(mstr列(intI) & " AS """ & mstr別名(intI) & """, ")
                        lstGroup.Add(mstr列(intI))
                    End If
                Next
            Next
            ' The sums follow the key columns and use up the trailing comma that each key leaves.
            sbSelect.Append("SUM(kosu) AS ""URIALL_KOSU"", SUM(urkei) AS ""URIALL_URKEI""")
            If lstGroup.Count > 0 Then
                ' Without keys there is no GROUP BY and the result is a single row of totals. With
                ' keys, rows come back sorted by the same keys in the same order.
                sbWhere.Append(" GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup))
            End If
            cmd.CommandText = sbSelect.ToString & sbWhere.ToString
            ' A new table on each run keeps an earlier result from being merged into this one.
            gudtOutTable_1 = New DataTable
            Using rdr = cmd.ExecuteReader()
                gudtOutTable_1.Load(rdr)
            End Using
        End Using
        ' Closing ends ShowDialog for the caller, and the rows stay in gudtOutTable_1 afterwards.
        Close()
    End Sub
End Class
