''' <summary>
''' ファンクションパネル：キー 1～12（下段に Shift+ 13～24）、メッセージ、プログレスバー
''' </summary>
Public Class CntFunctionPanel
    Inherits System.Windows.Forms.UserControl
    ''' <summary>キーボタンが押された（1～24）</summary>
    Public Event mcntFP_Click(ByVal intKey As Integer)

    ''' <summary>
    ''' Index 0 switches the whole panel and 1 to 24 switch single keys; cntsubFP_Disp(1) enables a
    ''' key only when index 0, its own index and its bottom name are all set.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    ''' <summary>
    ''' The L names form the first text line of a key and the B names the second; a key whose B name
    ''' is blank is disabled, and above 12 it is also hidden.
    ''' </summary>
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' Index 0 is the bar maximum and index 1 its value; cntsubFP_Disp(6) clamps both before
    ''' showing them.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer
    Private lblMsg As New Label With {.Location = New Point(6, 4), .Size = New Size(700, 20), .BorderStyle = BorderStyle.Fixed3D,
                                      .TextAlign = ContentAlignment.MiddleLeft, .BackColor = Color.White, .ForeColor = Color.Red}
    Private pbr As New ProgressBar With {.Location = New Point(712, 4), .Size = New Size(298, 20)}
    Private btnF(24) As Button

    Public Sub New()
        Me.Height = 110
        Me.Controls.AddRange({lblMsg, pbr})
        For intI As Integer = 1 To 24
            ' Keys 13 to 24 reuse the columns of keys 1 to 12 one row lower, and each group of
            ' four columns gets 6 extra pixels, so key 5 (and key 17) has intN 4 and X = 6 + 4*83
            ' + 1*6 = 344.
            Dim intN As Integer = (intI - 1) Mod 12
            btnF(intI) = New Button With {.Name = "btnF" & intI, .Tag = intI, .TabStop = False,
                                          .Location = New Point(6 + intN * 83 + (intN \ 4) * 6, If(intI <= 12, 28, 72)),
                                          .Size = New Size(80, If(intI <= 12, 40, 34))}
            ' Tag holds the key number, so this one lambda serves every button and raises
            ' mcntFP_Click with 1 to 24.
            AddHandler btnF(intI).Click, Sub(sender As Object, e As EventArgs) RaiseEvent mcntFP_Click(CInt(CType(sender, Button).Tag))
            Me.Controls.Add(btnF(intI))
        Next
        ' Init runs after all 24 buttons exist, because cntsubFP_Disp(1) touches each of them.
        mcntFP_Init()
    End Sub

    Public Sub mcntFP_Init()
        ' ReDim refills the arrays with defaults (False, Nothing strings, empty colors), so
        ' afterwards every key is blank, disabled and in system colors, and keys 13 to 24 are
        ' hidden.
        ReDim mcntFPintF_FUNC(24), mcntFPstrL_NAME(24), mcntFPstrB_NAME(24), mcntFPcolBColor(24), mcntFPcolFColor(24), mcntFPintPbar(1)
        mcntFPstrMsg = ""
        cntsubFP_Disp(1)
        cntsubFP_Disp(5)
        cntsubFP_Disp(6)
    End Sub

    ''' <summary>
    ''' 1:キー 5:メッセージ 6:プログレスバー（最大 mcntFPintPbar(0)、値 (1)）
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For intI As Integer = 1 To 24
                    With btnF(intI)
                        ' Trim turns a Nothing name into an empty string, so unset names need no
                        ' check; a lower-row key gets the Shift+ prefix only when it has a bottom
                        ' name.
                        .Text = If(intI > 12 And Trim(mcntFPstrB_NAME(intI)) <> "", "Shift+", "") & Trim(mcntFPstrL_NAME(intI)) & vbCrLf & mcntFPstrB_NAME(intI)
                        ' The upper row is always shown; a lower-row key appears only when its
                        ' bottom name is not blank.
                        .Visible = intI <= 12 Or Trim(mcntFPstrB_NAME(intI)) <> ""
                        .Enabled = mcntFPintF_FUNC(0) And mcntFPintF_FUNC(intI) And Trim(mcntFPstrB_NAME(intI)) <> ""
                        ' An empty Color means no color was set, so the system button colors are
                        ' used instead.
                        .BackColor = If(mcntFPcolBColor(intI).IsEmpty, SystemColors.Control, mcntFPcolBColor(intI))
                        .ForeColor = If(mcntFPcolFColor(intI).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intI))
                    End With
                Next
            Case 5
                lblMsg.Text = mcntFPstrMsg
                ' Refresh paints the label at once, so the message appears even while the calling
                ' code keeps the UI thread busy.
                lblMsg.Refresh()
            Case 6
                ' Maximum is set first so the value can be clamped against it: maximum 100 with
                ' value 150 shows 100, value -5 shows 0, and a negative maximum becomes 0.
                pbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                pbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), pbr.Maximum)
                pbr.Refresh()
        End Select
    End Sub
End Class
