''' <summary>
''' Header panel of the print-range dialog: slot 0 title, 1 program name, 2 version, then
''' caption/value pairs 3-4 store, 5-6 terminal, 7-8 operator, and 9 to 11 (11 the printer).
''' </summary>
Public Class CntHP
    Inherits Panel

    ''' <summary>
    ''' Twelve slots, 0 to 11, laid out as described in the class summary.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlblTitle As New Label With {.AutoSize = True, .Location = New Point(10, 8)}
    Private mlblPgm As New Label With {.AutoSize = True, .Location = New Point(700, 12)}
    Private mlblInfo As New Label With {.AutoSize = True, .Location = New Point(12, 62)}

    Public Sub New()
        Dock = DockStyle.Top
        Height = 100
        BackColor = Color.SteelBlue
        ForeColor = Color.White
        mlblTitle.Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
        Controls.AddRange(New Control() {mlblTitle, mlblPgm, mlblInfo})
    End Sub

    Public Sub mcntHP_Init()
        ' GetUpperBound keeps this loop covering every slot if the array is resized.
        For intI As Integer = 0 To mcntHP_NAME.GetUpperBound(0)
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    Public Sub mcntHP_Disp()
        mlblTitle.Text = mcntHP_NAME(0)
        ' The program ID comes from the shared gstrPGMID, not from a slot.
        mlblPgm.Text = gstrPGMID & "  " & mcntHP_NAME(1) & "  " & mcntHP_NAME(2)
        ' Each caption is joined directly to its value, pairs are separated by four spaces, and
        ' slot 11 stands alone at the end.
        mlblInfo.Text = mcntHP_NAME(3) & mcntHP_NAME(4) & "    " & mcntHP_NAME(5) & mcntHP_NAME(6) & "    " &
            mcntHP_NAME(7) & mcntHP_NAME(8) & "    " & mcntHP_NAME(9) & mcntHP_NAME(10) & "    " & mcntHP_NAME(11)
    End Sub
End Class
