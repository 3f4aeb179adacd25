''' <summary>
''' ヘッダーパネル
''' </summary>
Public Class CntHeaderPanel
    Inherits System.Windows.Forms.UserControl
    Public mcntHP_NAME(11) As String
    Public Sub mcntHP_Init()
    End Sub
    Public Sub mcntHP_Disp()
    End Sub
End Class
