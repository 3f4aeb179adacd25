''' <summary>
''' マスタ検索画面
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form
    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
