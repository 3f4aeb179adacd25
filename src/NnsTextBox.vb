Namespace NnsTextBox
    ''' <summary>
    ''' 数値入力テキストボックス
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
        ''' <summary>
        ''' Both properties are only stored here; this class applies neither of them to typed text.
        ''' </summary>
        Public Property NnsMinValue As Long = 0
        Public Property Nnsﾏｲﾅｽ As Boolean = False
    End Class
End Namespace
