<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm集計明細
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMsg = New System.Windows.Forms.Label
        Me.pbr抽出 = New System.Windows.Forms.ProgressBar
        Me.btn中止 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(20, 16)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(260, 18)
        Me.lblMsg.Text = "データ抽出中..."
        '
        'pbr抽出
        '
        Me.pbr抽出.Location = New System.Drawing.Point(20, 42)
        Me.pbr抽出.MarqueeAnimationSpeed = 50
        Me.pbr抽出.Name = "pbr抽出"
        Me.pbr抽出.Size = New System.Drawing.Size(260, 18)
        Me.pbr抽出.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'btn中止
        '
        Me.btn中止.Location = New System.Drawing.Point(105, 72)
        Me.btn中止.Name = "btn中止"
        Me.btn中止.Size = New System.Drawing.Size(90, 28)
        Me.btn中止.Text = "中止"
        '
        'Frm集計明細
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 112)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pbr抽出)
        Me.Controls.Add(Me.btn中止)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Frm集計明細"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "集計明細"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents pbr抽出 As System.Windows.Forms.ProgressBar
    Friend WithEvents btn中止 As System.Windows.Forms.Button

End Class
