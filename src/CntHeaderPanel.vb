''' <summary>
''' ヘッダーパネル：0 タイトル、1 名称、2 バージョン、3～8 店舗・端末・担当者、11 プリンター
''' </summary>
Public Class CntHeaderPanel
    Inherits System.Windows.Forms.UserControl
    Public mcntHP_NAME(11) As String
    Private lblTitle As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(12, 0, 0, 0),
                                        .Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)}
    Private lblInfo As New Label With {.Dock = DockStyle.Right, .Width = 520, .TextAlign = ContentAlignment.MiddleRight, .Padding = New Padding(0, 0, 12, 0)}

    Public Sub New()
        Me.BackColor = Color.MidnightBlue
        Me.ForeColor = Color.White
        Me.Height = 56
        ' The fill label is added first and the right-docked label last, so lblInfo takes its 520
        ' pixels and lblTitle fills the rest.
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblInfo)
    End Sub

    Public Sub mcntHP_Init()
        ' Clearing the array leaves every slot Nothing, which mcntHP_Disp shows as blank.
        ReDim mcntHP_NAME(11)
        mcntHP_Disp()
    End Sub

    ''' <summary>
    ''' 空でない名称だけを表示する
    ''' </summary>
    Public Sub mcntHP_Disp()
        lblTitle.Text = Trim(mcntHP_NAME(0))
        ' Info is at most three lines: slots 1–2, 3–8 and 9–11, and a line whose slots are all
        ' blank is dropped. Replace removes the two-space separator after a colon, so "店舗:"
        ' followed by "001" reads "店舗:001".
        lblInfo.Text = String.Join(vbCrLf, {fncJoin(1, 2), fncJoin(3, 4, 5, 6, 7, 8).Replace(":  ", ":"),
                                            fncJoin(9, 10, 11)}.Where(Function(s) s <> ""))
    End Sub

    Private Function fncJoin(ByVal ParamArray intNo() As Integer) As String
        ' Each slot is trimmed and blank ones are skipped before joining, so missing names leave
        ' no doubled separators.
        Return String.Join("  ", intNo.Select(Function(i) Trim(mcntHP_NAME(i))).Where(Function(s) s <> ""))
    End Function
End Class
