''' <summary>
''' 設定画面：即印字のプリンター
''' </summary>
Public Class FrmMT0223_設定
    Inherits System.Windows.Forms.Form
End Class
