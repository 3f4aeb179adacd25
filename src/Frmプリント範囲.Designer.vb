<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmプリント範囲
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
        Me.CntHP = New MT0223.CntHeaderPanel
        Me.CntFP = New MT0223.CntFunctionPanel
        Me.grpChk1 = New System.Windows.Forms.GroupBox
        Me.chk1_1 = New System.Windows.Forms.CheckBox
        Me.chk1_2 = New System.Windows.Forms.CheckBox
        Me.lbl年月 = New System.Windows.Forms.Label
        Me.grpChk1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Dock = System.Windows.Forms.DockStyle.Top
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1016, 56)
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CntFP.Location = New System.Drawing.Point(0, 620)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1016, 110)
        Me.CntFP.TabStop = False
        '
        'grpChk1
        '
        Me.grpChk1.Controls.Add(Me.chk1_1)
        Me.grpChk1.Controls.Add(Me.chk1_2)
        Me.grpChk1.Name = "grpChk1"
        Me.grpChk1.Visible = False
        '
        'chk1_1
        '
        Me.chk1_1.AutoSize = True
        Me.chk1_1.Name = "chk1_1"
        Me.chk1_1.Tag = 1
        Me.chk1_1.Text = "個別店舗"
        '
        'chk1_2
        '
        Me.chk1_2.AutoSize = True
        Me.chk1_2.Name = "chk1_2"
        Me.chk1_2.Tag = 2
        Me.chk1_2.Text = "店舗合計"
        '
        'lbl年月
        '
        Me.lbl年月.Name = "lbl年月"
        Me.lbl年月.Visible = False
        '
        'Frmプリント範囲
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1016, 730)
        Me.Controls.Add(Me.grpChk1)
        Me.Controls.Add(Me.lbl年月)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.CntHP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Frmプリント範囲"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Frmプリント範囲"
        Me.grpChk1.ResumeLayout(False)
        Me.grpChk1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CntHP As MT0223.CntHeaderPanel
    Public WithEvents CntFP As MT0223.CntFunctionPanel
    Friend WithEvents grpChk1 As System.Windows.Forms.GroupBox
    Public WithEvents chk1_1 As System.Windows.Forms.CheckBox
    Public WithEvents chk1_2 As System.Windows.Forms.CheckBox
    Public WithEvents lbl年月 As System.Windows.Forms.Label
End Class
