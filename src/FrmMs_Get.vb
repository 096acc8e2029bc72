''' <summary>
''' A form with no behaviour that only holds an Npgsql connection.
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    Public mcnnMate As NpgsqlConnection
End Class
