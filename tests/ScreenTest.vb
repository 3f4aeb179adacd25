Imports System.Text.RegularExpressions

''' <summary>
''' The print-range screen through mFrmMT0223's own Load and Shown.
''' </summary>
Public Class ScreenTest

    ''' <summary>Answers the staff dialog (a TextBox and OK) with the given texts in turn.</summary>
    Private Sub subAnswer(ByVal ParamArray strAns() As String)
        ' Each window that opens takes the next text in order. Dequeue throws if more windows open
        ' than texts were given.
        Dim queAns As New Queue(Of String)(strAns)
        gOnWindow = Sub(frm)
                        frm.Controls.OfType(Of TextBox).First.Text = queAns.Dequeue
                        CType(frm.AcceptButton, Button).PerformClick()
                    End Sub
    End Sub

    ''' <summary>Moves the focus into a box and out again, so that leaving it checks it.</summary>
    Private Sub subLeave(ByVal txt As TextBox, ByVal strText As String)
        txt.Focus()
        txt.Text = strText
        ' Moving the focus to another box is what makes the box's leave check run.
        gFrmプリント範囲.txtメーカーFrom.Focus()
    End Sub

    ''' <summary>Runs with the default definition file edited by a pattern, then deletes it.</summary>
    Private Sub subRunDef(ByVal strPattern As String, ByVal strRepl As String, ByVal subSteps As Action)
        ' This is the same definition file as in ReportTest, and it is deleted when the run ends.
        Dim strDef As String = Path.Combine(OutDir, "INI", "MT0223_発注検討表.xml")
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' With no file present, an empty start writes the defaults, so the pattern always has text
        ' to act on.
        If File.Exists(strDef) = False Then subRun(Sub()
                                                   End Sub)
        ' If the pattern does not match, the file is written back unchanged.
        File.WriteAllText(strDef, Regex.Replace(File.ReadAllText(strDef, sjis), strPattern, strRepl), sjis)
        Try
            subRun(subSteps)
        Finally
            File.Delete(strDef)
            gOnWindow = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub Start_shows_the_screen_and_F1_saves_the_staff_number()
        Dim strIni As String = Path.Combine(OutDir, "INI", "初期設定.xml")
        ' The bytes are kept because F1 writes the staff number into this file.
        Dim bytIni() As Byte = File.ReadAllBytes(strIni)
        Try
            ' The first Shift+F1 (key 13) is answered with "12a", and the header must still show
            ' the old staff number. The second is answered with "123", which shows as 00123.
            subAnswer("12a", "123")
            subRun(Sub()
                       With gFrmプリント範囲
                           Assert.Equal("MT0223発注検討表", .Text)
                           Dim fncHead = Function() String.Join(" ", .CntHP.Controls.Cast(Of Control).Select(Function(c) c.Text))
                           ' Staff numbers are padded to five digits, so 123 shows as "00123".
                           Dim strStaff As String = "担当者:" & Format(glngIni担当者, "00000")
                           For Each strPart In {"発 注 検 討 表", gstrVER, "店舗番号:1", "端末番号:1", strStaff}
                               Assert.Contains(strPart, fncHead())
                           Next
                           For Each intKey In {1, 3, 5, 6, 7, 8, 13, 17}
                               Dim btn As Button = .CntFP.Controls("btnF" & intKey)
                               Assert.True(.Fkey(intKey) And btn.Enabled And btn.Visible, "key " & intKey)
                           Next
                           Dim txtShown = {.txt店舗From, .txt店舗To, .txt日付From, .txt分類From, .txt分類To, .txt部門From, .txt部門To,
                                           .txt仕入先From, .txt仕入先To, .txtメーカーFrom, .txtメーカーTo, .txtレポートFrom, .txtレポートTo}
                           Assert.All(txtShown, Sub(txt) Assert.True(txt.Visible))
                           Assert.False(.txt委託From.Visible Or .txt日付To.Visible Or .lbl年月.Visible)
                           Assert.Equal({"0", "99999", Now.ToString("yyyy\/MM\/dd"), "-100", "99999", "70", "90"},
                                        {.txt店舗From.Text, .txt店舗To.Text, .txt日付From.Text, .txtレポートFrom.Text, .txtレポートTo.Text,
                                         .txt委託From.Text, .txt委託To.Text})
                           Assert.True(.chk1_1.Checked And .chk1_2.Checked)
                           subKey(13)
                           Assert.Contains(strStaff, fncHead())
                           subKey(13)
                           Assert.Contains("担当者:00123", fncHead())
                           subKey(1)
                       End With
                   End Sub)
            Dim fncSaved = Function() File.ReadAllText(strIni, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Assert.Contains("<Xml担当者>00123</Xml担当者>", fncSaved())
            ' A second start that only presses F1 must keep 00123, so the number read back at
            ' start is what gets saved again.
            subRun(Sub() subKey(1))
            Assert.Contains("<Xml担当者>00123</Xml担当者>", fncSaved())
        Finally
            File.WriteAllBytes(strIni, bytIni)
            gOnWindow = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub F3_resets_every_box_and_the_errors()
        subRun(Sub()
                   With gFrmプリント範囲
                       ' 委託From is hidden on this screen, yet F3 must still reset it to 70.
                       .txt委託From.Text = "5"
                       subLeave(.txt部門From, "x")
                       Assert.True(.mblnERR_On)
                       CType(.CntFP.Controls("btnF3"), Button).PerformClick()
                       Assert.Equal({"0", "70"}, {.txt部門From.Text, .txt委託From.Text})
                       Assert.Equal(Drawing.SystemColors.Window, .txt部門From.BackColor)
                       Assert.False(.mblnERR_On)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub Wrong_entries_are_marked_and_refuse_F5_with_message_17()
        subRun(Sub()
                   With gFrmプリント範囲
                       ' Each entry must fail on leaving the box: a negative store, a letter, Feb
                       ' 29 of the non-leap year 2023, and 99999 in 部門, whose range is 0 to 9999.
                       For Each udtBad In {(.txt店舗From, "-1"), (.txt分類To, "1a"), (.txt日付From, "2023/02/29"), (.txt部門From, "99999")}
                           subLeave(udtBad.Item1, udtBad.Item2)
                           Assert.True(.mblnERR_On, udtBad.Item2)
                           Assert.NotEqual(Drawing.SystemColors.Window, udtBad.Item1.BackColor)
                           ' Putting back the box's initial From value, looked up by its Tag,
                           ' clears the mark before the next bad entry.
                           subLeave(udtBad.Item1, .gudt項目Data(CInt(udtBad.Item1.Tag)).mlngInitFrom)
                       Next
                       subLeave(.txtレポートFrom, "-9999")
                       ' Since 2024 is a leap year, the eight digits are accepted and shown with
                       ' slashes.
                       subLeave(.txt日付From, "20240229")
                       Assert.False(.mblnERR_On)
                       Assert.Equal("2024/02/29", .txt日付From.Text)
                       ' The reversed range 7 to 6 is entered last, and F5 must refuse with the
                       ' remaining-errors message.
                       subLeave(.txt仕入先From, "7")
                       subLeave(.txt仕入先To, "6")
                       subKey(5)
                       Assert.Equal("入力エラーが残っています。", .CntFP.mcntFPstrMsg)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub Free_selection_gives_the_ticked_codes_to_the_host()
        ' ON CONFLICT DO NOTHING lets the test run again over rows that already exist.
        subSql("INSERT INTO TENPO (KAISYA, CD, NAME) VALUES (1, 1, '本店'), (1, 2, '駅前店') ON CONFLICT DO NOTHING;" &
               "INSERT INTO BUMON (KAISYA, CD, NAME) VALUES (1, 1, '食品'), (1, 2, '雑貨') ON CONFLICT DO NOTHING")
        Dim lstOpened As New List(Of String)
        gOnWindow = Sub(frm)
                        lstOpened.Add(frm.Text)
                        Dim lst As CheckedListBox = frm.Controls.OfType(Of CheckedListBox).First
                        ' Only the item starting with "000002" is ticked. If no item starts with
                        ' it, FindIndex gives -1 and SetItemChecked throws.
                        lst.SetItemChecked(lst.Items.Cast(Of String).ToList.FindIndex(Function(s) s.StartsWith("000002")), True)
                        CType(frm.AcceptButton, Button).PerformClick()
                    End Sub
        ' The third field of both 店舗 and 部門 changes from 0001 to 0010.
        subRunDef("(<Xml(店舗|部門)>[^,]*,[^,]*,)0001", "${1}0010",
                  Sub()
                      Dim frmHost As mFrmMT0223 = Application.OpenForms.OfType(Of mFrmMT0223).First
                      ' The host's private methods are called through reflection on the single
                      ' open mFrmMT0223.
                      Dim subHost = Sub(strName As String) GetType(mFrmMT0223).GetMethod(strName,
                                        Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmHost, Nothing)
                      subHost("sub店舗_範囲_To_集計")
                      Assert.Equal({2}, gFrm集計明細.mudtTENPO_SET)
                      ' Before the department call, the read-only box with Tag 6 is focused and
                      ' the message queue is pumped.
                      gFrmプリント範囲.Controls.OfType(Of TextBox).First(Function(t) t.ReadOnly And CInt(t.Tag) = 6).Focus()
                      Application.DoEvents()
                      subHost("sub部門_範囲_To_集計")
                      Assert.Equal({2}, gFrm集計明細.mudtBUMON_SET)
                      Assert.Equal({"店舗選択", "部門選択"}, lstOpened)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Radio_group_from_the_definition_sets_its_type()
        ' The definition's radio group must first give type 1. Ticking 仕入数 must then change it to
        ' 3.
        subRunDef("(<Xmlラジオ1>[^,]*,)0", "${1}1",
                  Sub()
                      Assert.Equal(1, gintRbn1_Type)
                      gFrmプリント範囲.Controls.OfType(Of GroupBox).SelectMany(Function(g) g.Controls.OfType(Of RadioButton)).
                          First(Function(r) r.Text = "仕入数").Checked = True
                      Assert.Equal(3, gintRbn1_Type)
                  End Sub)
    End Sub
End Class
