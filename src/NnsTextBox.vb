Namespace NnsTextBox
    ''' <summary>
    ''' Entry box of the print-range dialog. The entry rules live in the dialog, which knows each
    ''' item's range.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
