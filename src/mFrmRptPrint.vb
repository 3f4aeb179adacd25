''' <summary>
''' 印刷画面：RptMT0223_Out を実行し、プレビュー・印字・ＰＤＦ出力する
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form
End Class
