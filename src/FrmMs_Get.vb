''' <summary>The master look-up form; it takes the connection at start.</summary>
Public Class FrmMs_Get
    Inherits Form
    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
