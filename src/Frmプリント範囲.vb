''' <summary>
''' プリント範囲画面（作業画面）：画面定義から項目・チェック・ラジオを並べ、入力を検査し、キーを mFrmMT0223 に渡す
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public mcnnMate As Npgsql.NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Fkey(n) decides whether key n does anything in subFkey_Click; subFkey_Function copies it to
    ''' the panel.
    ''' </summary>
    Public Fkey(24) As Boolean
    ''' <summary>
    ''' Set to True when key 3 resets the screen.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' True while at least one item still fails its check; while it is True, entering a box does
    ''' not replace the error message with the item's help text.
    ''' </summary>
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long

    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
    Public txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
    Public txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
    Public txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
    Public txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
    Public txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
    Public txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
    Public txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
    Public txt品番From As New NnsTextBox.NnsTextBox, txt品番to As New NnsTextBox.NnsTextBox
    Public txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
    Public txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
    Public txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
    Public txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
    Public txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
    Public txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox

    '項目番号 1～23 の From/To、名称、「～」
    Private mtxtFrom() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Index 0 of both arrays is Nothing, so item number n, the Tag of its boxes and the index of
    ''' gudt項目Data all match.
    ''' </summary>
    Private mtxtTo() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Slot 2 is the designer label lbl年月; the other slots are created in the constructor.
    ''' </summary>
    Private mlbl(23) As Label
    Private mlblKara(23) As Label
    ''' <summary>
    ''' One error flag per item (index 0 unused); fncItem_Chk keeps mblnERR_On equal to "any flag
    ''' set".
    ''' </summary>
    Private mblnErr(23) As Boolean
    ''' <summary>
    ''' Becomes True only after the Shown events, so focus moves during loading cannot open a
    ''' selection form.
    ''' </summary>
    Private mblnShown As Boolean

    Public Sub New()
        InitializeComponent()
        ' Gives other code a global reference to this screen's function panel.
        gcntFP = CntFP
        ' The order must follow the item numbers 1 to 23 of the screen definition, because every
        ' handler finds its item through the Tag set from this index.
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom,
                    txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From,
                    txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo,
                  txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番to,
                  txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        For intI As Integer = 1 To 23
            ' Item 2 reuses the designer label, which is already on the form, so it is not added
            ' again.
            mlbl(intI) = If(intI = 2, lbl年月, New Label With {.TextAlign = ContentAlignment.MiddleRight, .Visible = False})
            mlblKara(intI) = New Label With {.Text = "～", .AutoSize = True, .Visible = False}
            For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
                ' From and To share the item number as Tag, so one set of handlers serves all 46
                ' boxes.
                txt.Tag = intI
                txt.Visible = False
                AddHandler txt.Enter, AddressOf subTxt_Enter
                AddHandler txt.Leave, AddressOf subTxt_Leave
                AddHandler txt.TextChanged, AddressOf subTxt_Changed
            Next
            If intI <> 2 Then Controls.Add(mlbl(intI))
            Controls.AddRange({mlblKara(intI), mtxtFrom(intI), mtxtTo(intI)})
        Next
    End Sub

    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        glngIni担当者 = modMT0223.glngIni担当者
        For intI As Integer = 1 To 23
            subItem_Set(intI)
        Next
        ' The groups get tab indexes from 100 upward; item boxes use mintIndex*2 and
        ' mintIndex*2+1.
        grpChk1.TabIndex = 100
        subGroup_Set(gudtチェックボックス項目Data(1), grpChk1, 1, False)
        subGroup_Set(gudtチェックボックス項目Data(2), New GroupBox With {.TabIndex = 101}, 2, False)
        For intI As Integer = 1 To 3
            ' Radio groups 1 to 3 get tab indexes 102 to 104.
            subGroup_Set(gudtラジオボックス項目Data(intI), New GroupBox With {.TabIndex = 101 + intI}, intI, True)
        Next
        ' Initial values are written only after layout, so the boxes already carry their Tag and
        ' MaxLength.
        subInit_Set()
        ' Focus goes to the From box with the lowest tab index among items in use (flag 1); with
        ' none, FirstOrDefault gives Nothing and no control is focused.
        ActiveControl = mtxtFrom.Skip(1).Where(Function(t) gudt項目Data(CInt(t.Tag)).mintFlag = 1).OrderBy(Function(t) t.TabIndex).FirstOrDefault
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' ShownGo and Disp_New_Go run before mblnShown is set, so a free-select box cannot open
        ' while their handlers move focus.
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        mblnShown = True
    End Sub

    ''' <summary>
    ''' 使用区分 1 は範囲（ToTxtFlag 1 なら「～」と To も）、10/11 は自由選択の枠、0 は隠す
    ''' </summary>
    Private Sub subItem_Set(ByVal intI As Integer)
        With gudt項目Data(intI)
            ' A To box needs both the range flag 1 and ToTxtFlag 1.
            Dim blnTo As Boolean = .mintFlag = 1 And .mintToTxtFlag = 1
            ' Date items (NoteFlag 2) get room for 10 characters and others for their byte count,
            ' at least 3: 5 bytes gives 14+40 = 54 pixels, a date 94, and 2 bytes 38.
            Dim intW As Integer = 14 + 8 * If(.mintNoteFlag = 2, 10, Math.Max(.mintNnsMaxByte, 3))
            mlbl(intI).Text = Trim(.mstrName)
            ' The name label sits 164 pixels left of the From box and is 160 wide, leaving a
            ' 4-pixel gap.
            mlbl(intI).SetBounds(.mintPosX - 164, .mintPosY, 160, 20)
            mlbl(intI).Visible = .mintFlag <> 0
            mtxtFrom(intI).SetBounds(.mintPosX, .mintPosY, intW, 20)
            ' "～" starts 4 pixels after the From box and the To box 24 pixels after it.
            mlblKara(intI).Location = New Point(.mintPosX + intW + 4, .mintPosY + 3)
            mtxtTo(intI).SetBounds(.mintPosX + intW + 24, .mintPosY, intW, 20)
            For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
                ' MaxLength is set only for a positive byte count; otherwise the box keeps its own
                ' limit.
                If .mintNnsMaxByte > 0 Then txt.MaxLength = .mintNnsMaxByte
                ' From takes mintIndex*2 and To the next number, so index 7 gives tab stops 14 and
                ' 15.
                txt.TabIndex = .mintIndex * 2 + If(txt Is mtxtTo(intI), 1, 0)
                txt.TabStop = .mintTabStop <> 0
            Next
            mtxtFrom(intI).Visible = .mintFlag = 1
            mlblKara(intI).Visible = blnTo
            mtxtTo(intI).Visible = blnTo
            If .mintFlag = 10 Or .mintFlag = 11 Then
                Dim txtFree As New TextBox With {.Text = "自由選択", .ReadOnly = True, .Tag = intI}
                txtFree.SetBounds(.mintPosX, .mintPosY, 100, 20)
                txtFree.TabIndex = .mintIndex * 2
                AddHandler txtFree.Enter, AddressOf subFree_Enter
                AddHandler txtFree.MouseDown, AddressOf subFree_Enter
                Controls.Add(txtFree)
            End If
        End With
    End Sub

    ''' <summary>
    ''' 使用区分 1 のグループを定義の位置・大きさで置き、詳細 1～8 のうち使うものを並べる。
    ''' チェック 1 の詳細 1・2 は chk1_1・chk1_2。ラジオは最初の詳細を選んでおく。
    ''' </summary>
    Private Sub subGroup_Set(ByVal udt As udtボックス項目Data, ByVal grp As GroupBox, ByVal intG As Integer, ByVal blnRadio As Boolean)
        ' Only groups with flag 1 are placed; any other flag leaves the group off the form.
        If udt.mintFlag <> 1 Then Exit Sub
        grp.Text = Trim(udt.mstrGbxNm)
        grp.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        grp.Visible = True
        Controls.Add(grp)
        For intN As Integer = 1 To 8
            ' The loop number is copied so each handler lambda keeps its own detail number instead
            ' of sharing the loop variable.
            Dim intNo As Integer = intN
            ' Reflection builds field names from the number, e.g. detail 3 reads mstrchkNm3,
            ' mintchkNm3_X and mintchkNm3_Y, so the structure needs these fields for 1 to 8.
            Dim fncGet = Function(strField As String) GetType(udtボックス項目Data).GetField(String.Format(strField, intNo)).GetValue(udt)
            If CBool(fncGet("mblnchkNm{0}Flag")) = False Then Continue For
            Dim btn As ButtonBase
            If blnRadio Then
                Dim rbn As New RadioButton
                ' Only the button that becomes checked reports, so one selection gives one event,
                ' not a second one for the button that was cleared.
                AddHandler rbn.CheckedChanged, Sub() If rbn.Checked Then subRbn_Changed(intG, intNo)
                btn = rbn
            ElseIf intG = 1 And intNo <= 2 Then
                btn = If(intNo = 1, chk1_1, chk1_2)
            Else
                Dim chk As New CheckBox
                ' These boxes report their detail number on both check and uncheck.
                AddHandler chk.CheckedChanged, Sub() If intG = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(intNo) Else RaiseEvent Frmプリント範囲_Chk2chg(intNo)
                btn = chk
            End If
            btn.Text = CStr(fncGet("mstrchkNm{0}"))
            btn.Location = New Point(CInt(fncGet("mintchkNm{0}_X")), CInt(fncGet("mintchkNm{0}_Y")))
            btn.AutoSize = True
            grp.Controls.Add(btn)
            ' The first radio added is checked; its handler is already attached, so this also sets
            ' gintRbnN_Type to that detail.
            If blnRadio And grp.Controls.Count = 1 Then CType(btn, RadioButton).Checked = True
        Next
    End Sub

    Private Sub subRbn_Changed(ByVal intG As Integer, ByVal intN As Integer)
        Select Case intG
            Case 1
                ' The choice is kept in the global before the event, so handlers can read it
                ' there.
                gintRbn1_Type = intN
                RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
            Case 2
                gintRbn2_Type = intN
                RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
            Case 3
                gintRbn3_Type = intN
                RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
        End Select
    End Sub

    Private Sub chk1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk1_1.CheckedChanged, chk1_2.CheckedChanged
        RaiseEvent Frmプリント範囲_Chk1Chg(CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' 表示・非表示に関わらず全項目を初期値に戻す（日付項目は 0000/00/00 形式、日付は当日）
    ''' </summary>
    Private Sub subInit_Set()
        For intI As Integer = 1 To 23
            With gudt項目Data(intI)
                ' Item 16 is plain text; date items show an 8-digit number with slashes after the
                ' 4th and 6th digits, and item 3's From uses gintSTART_Date instead of its defined
                ' value.
                If intI = 16 Then
                    mtxtFrom(intI).Text = Trim(.mstrInitFrom)
                    mtxtTo(intI).Text = Trim(.mstrInitTo)
                ElseIf .mintNoteFlag = 2 Then
                    mtxtFrom(intI).Text = Format(If(intI = 3, gintSTART_Date, .mlngInitFrom), "0000/00/00")
                    mtxtTo(intI).Text = Format(.mlngInitTo, "0000/00/00")
                Else
                    mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(.mlngInitTo)
                End If
            End With
            mtxtFrom(intI).BackColor = SystemColors.Window
            mtxtTo(intI).BackColor = SystemColors.Window
        Next
        ' ReDim clears every error flag together with the pink colors set above.
        ReDim mblnErr(23)
        mblnERR_On = False
        ' Setting Checked raises Chk1Chg whenever the value changes.
        chk1_1.Checked = gudtチェックボックス項目Data(1).mblnchkNm1_Chk
        chk1_2.Checked = gudtチェックボックス項目Data(1).mblnchkNm2_Chk
    End Sub

    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Dim intI As Integer = CInt(CType(sender, Control).Tag)
        ' While an error is shown, the help text does not overwrite it.
        If mblnERR_On = False Then
            CntFP.mcntFPstrMsg = Trim(gudt項目Data(intI).mstrMemo1)
            CntFP.cntsubFP_Disp(5)
        End If
        RaiseEvent Frmプリント範囲_TxtIn(intI)
    End Sub

    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim intI As Integer = CInt(CType(sender, Control).Tag)
        ' Every exit from a box checks its item, so a wrong From or To is marked as soon as focus
        ' leaves it.
        fncItem_Chk(intI)
        RaiseEvent Frmプリント範囲_Lost(intI)
    End Sub

    Private Sub subTxt_Changed(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' 項目の From（と To）を検査し、誤りの枠に色を付けて理由をパネルに出す。
    ''' mblnERR_On は誤りの項目が一つでも残る間 True。
    ''' </summary>
    Private Function fncItem_Chk(ByVal intI As Integer) As Boolean
        ' Items without a To box check only From.
        Dim blnTo As Boolean = gudt項目Data(intI).mintToTxtFlag = 1
        Dim blnOld As Boolean = mblnErr(intI)
        Dim strFrom As String = fncBox_Chk(intI, mtxtFrom(intI))
        Dim strTo As String = If(blnTo, fncBox_Chk(intI, mtxtTo(intI)), "")
        ' Order is compared only when both boxes passed; 品番 and date items compare as text, which
        ' works for dates because both are in 0000/00/00 form, and others as numbers: From "20"
        ' and To "3" fail as numbers, though as text "20" would come first.
        If blnTo And strFrom = "" And strTo = "" Then
            Dim strF As String = mtxtFrom(intI).Text.Trim, strT As String = mtxtTo(intI).Text.Trim
            If If(intI = 16 Or gudt項目Data(intI).mintNoteFlag = 2, String.CompareOrdinal(strF, strT), CLng(strF).CompareTo(CLng(strT))) > 0 Then
                strTo = "範囲の指定が正しくありません。"
            End If
        End If
        mtxtFrom(intI).BackColor = If(strFrom = "", SystemColors.Window, Color.LightPink)
        mtxtTo(intI).BackColor = If(strTo = "", SystemColors.Window, Color.LightPink)
        ' The item is wrong when either box produced a message.
        mblnErr(intI) = strFrom & strTo <> ""
        ' Recomputed over all items, so fixing one item keeps mblnERR_On True while another is
        ' still wrong.
        mblnERR_On = mblnErr.Contains(True)
        ' The message is written when the item is wrong now or was wrong before, so fixing an item
        ' replaces its old message with an empty one.
        If mblnErr(intI) Or blnOld Then
            CntFP.mcntFPstrMsg = strFrom & strTo
            CntFP.cntsubFP_Disp(5)
        End If
        Return Not mblnErr(intI)
    End Function

    ''' <summary>
    ''' 一つの枠の検査：整数、マイナスは Nnsﾏｲﾅｽ の時だけ、NnsMinValue 以上、NnsMaxByte 桁以内。
    ''' 日付項目は実在する日付（yyyyMMdd でも可、0000/00/00 形式に直す）。品番は文字のまま。
    ''' </summary>
    Private Function fncBox_Chk(ByVal intI As Integer, ByVal txt As NnsTextBox.NnsTextBox) As String
        Dim strText As String = txt.Text.Trim
        Dim datD As Date
        With gudt項目Data(intI)
            ' 品番 accepts any text.
            If intI = 16 Then
                Return ""
            ElseIf .mintNoteFlag = 2 Then
                ' Slashes are removed, so both 0000/00/00 and 8-digit input are accepted and must
                ' form a real date.
                strText = strText.Replace("/", "")
                If Date.TryParseExact(strText, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datD) = False Then
                    Return "日付が正しくありません。"
                End If
                ' Writing Text normalizes the box to 0000/00/00 and raises TextChanged, which
                ' fires Txtchg.
                txt.Text = Format(CLng(strText), "0000/00/00")
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(strText, "^-?[0-9]+$") = False Then
                Return "数字を入力してください。"
            ElseIf strText.StartsWith("-") And txt.Nnsﾏｲﾅｽ = False Then
                Return "マイナスは入力できません。"
            ElseIf strText.TrimStart("-"c).Length > .mintNnsMaxByte Then
                Return .mintNnsMaxByte & "桁以内で入力してください。"
            ElseIf CLng(strText) < txt.NnsMinValue Then
                Return txt.NnsMinValue & "以上を入力してください。"
            End If
        End With
        Return ""
    End Function

    ''' <summary>
    ''' 自由選択の枠に入ると（入ったままなら）次の項目へ進めてから選択画面を開く。季節は Got(105) で mFrmMT0223 が開く。
    ''' </summary>
    Private Sub subFree_Enter(ByVal sender As Object, ByVal e As EventArgs)
        'マウスでは枠の MouseDown で開く（Mono では画面の余白のクリックでも先頭の項目に入るため）
        If mblnShown And (TypeOf e Is MouseEventArgs Or Control.MouseButtons = Windows.Forms.MouseButtons.None) Then
            BeginInvoke(New MethodInvoker(Sub() subFree_Open(CType(sender, Control))))
        End If
    End Sub

    Private Sub subFree_Open(ByVal ctl As Control)
        ' Enter and MouseDown can both queue a call; the first moves focus away, so the second
        ' finds another active control and stops.
        If ActiveControl IsNot ctl Or Visible = False Then Exit Sub
        ' Focus moves on before the form opens, so returning from it does not land on the box and
        ' open it again.
        SelectNextControl(ctl, True, True, True, True)
        ' Items 1, 6, 7 and 8 open their selection forms here; item 19 raises Got(105) for the
        ' handler to act on.
        Select Case CInt(ctl.Tag)
            Case 1
                Sub店舗自由選択()
            Case 6
                gFrm部門選択.fnc選択()
            Case 7
                gFrm仕入選択.fnc選択()
            Case 8
                gFrmメーカー選択.fnc選択()
            Case 19
                RaiseEvent Frmプリント範囲_Got(105)
        End Select
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            e.Handled = True
            ' F1 to F12 become keys 1 to 12 and Shift adds 12, so Shift+F3 is key 15.
            subFkey_Click(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End If
    End Sub

    Private Sub CntFP_mcntFP_Click(ByVal intKey As Integer) Handles CntFP.mcntFP_Click
        subFkey_Click(intKey)
    End Sub

    ''' <summary>
    ''' キー n を押した時の処理（Fkey(n) が True の時だけ）。3 中止：全項目を初期値に戻す。13 担当者：番号を尋ねる。
    ''' 他は表示中の項目を検査してから Frmプリント範囲_Out(n)。
    ''' </summary>
    Public Sub subFkey_Click(ByVal intKey As Integer)
        ' Numbers outside 1 to 24 and keys whose Fkey is False are ignored.
        If intKey < 1 Or intKey > 24 OrElse Fkey(intKey) = False Then Exit Sub
        Select Case intKey
            Case 3
                ' Key 3 resets all items, clears the message and raises Disp_New_Go for a fresh
                ' start.
                subInit_Set()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                mblnChk_Cancel = True
                RaiseEvent Frmプリント範囲_Disp_New_Go()
            Case 13
                Dim strNo As String = fnc担当者入力()
                ' Nothing means the dialog was cancelled, so the staff number stays unchanged.
                If strNo Is Nothing Then Exit Sub
                ' One to five digits pass; an empty entry, letters or six digits show the message
                ' and keep the old number.
                If System.Text.RegularExpressions.Regex.IsMatch(strNo.Trim, "^[0-9]{1,5}$") = False Then
                    CntFP.mcntFPstrMsg = "担当者は０～９９９９９の数字で入力してください。"
                    CntFP.cntsubFP_Disp(5)
                    Exit Sub
                End If
                glngIni担当者 = CLng(strNo)
                ' Header slot 8 shows the number padded to five digits, e.g. 42 becomes "00042".
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            Case Else
                ' Key 1 skips the check; other keys check every item in use, and Out is raised
                ' either way, so its handler reads mblnERR_On to see the result.
                If intKey <> 1 Then
                    For intI As Integer = 1 To 23
                        If gudt項目Data(intI).mintFlag = 1 Then fncItem_Chk(intI)
                    Next
                End If
                RaiseEvent Frmプリント範囲_Out(intKey)
        End Select
    End Sub

    Private Function fnc担当者入力() As String
        Using frm As New Form With {.Text = "担当者", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                    .ClientSize = New Size(240, 72), .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False}
            ' The box starts with the current number in five digits.
            Dim txt As New TextBox With {.Location = New Point(10, 10), .Width = 220, .MaxLength = 5, .Text = Format(glngIni担当者, "00000")}
            Dim btnOK As New Button With {.Text = "ＯＫ", .DialogResult = DialogResult.OK, .Location = New Point(74, 40)}
            Dim btnNG As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Location = New Point(155, 40)}
            frm.Controls.AddRange({txt, btnOK, btnNG})
            frm.AcceptButton = btnOK
            frm.CancelButton = btnNG
            ' Cancel or closing the dialog returns Nothing; only OK returns the typed text.
            If frm.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            Return txt.Text
        End Using
    End Function

    ''' <summary>
    ''' Fkey をファンクションパネルのキーに写す
    ''' </summary>
    Public Sub subFkey_Function()
        For intI As Integer = 1 To 24
            ' Only keys 1 to 24 are copied; the panel's switch at index 0 is left as it is.
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Public Sub Sub店舗自由選択()
        gFrm店舗選択.fnc選択()
    End Sub

    Public Sub Sub季節自由選択()
        gFrm季節選択.fnc選択()
    End Sub
End Class
