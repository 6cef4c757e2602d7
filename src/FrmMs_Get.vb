''' <summary>
''' Master look-up form; the launcher hands it the connection, and nothing else here opens it.
''' </summary>
Public Class FrmMs_Get
    Inherits Form

    Public mcnnMate As NpgsqlConnection
End Class
