Imports System.Text.RegularExpressions

''' <summary>
''' The report side: F5, F6, F7 and Shift+F5 through mFrmMT0223's own handlers on the rows of tests/data.sql.
''' </summary>
Public Class ReportTest

    ''' <summary>
    ''' Path of the report definition file. subReport deletes it when it ends, so each test starts
    ''' from the definitions the program writes by default. The F5 test first creates the file with
    ''' an empty run and then edits it.
    ''' </summary>
    Private ReadOnly mstrDef As String = Path.Combine(OutDir, "INI", "MT0223_発注検討表.xml")
    ''' <summary>
    ''' Path of the init settings. subReport reads this file's bytes before any edit and writes them
    ''' back when it ends, so edits made by subEdit or by a step never reach the next test.
    ''' </summary>
    Private ReadOnly mstrIni As String = Path.Combine(OutDir, "INI", "初期設定.xml")
    ''' <summary>
    ''' Both XML files are read and written in Shift_JIS, so the regex edits keep the encoding the
    ''' program expects.
    ''' </summary>
    Private ReadOnly sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the text of the last print window that had text. It stays empty when no step opened a
    ''' preview.
    ''' </summary>
    Private mstrPreview As String = ""

    ''' <summary>
    ''' Loads the rows, lets subEdit change the files, runs each steps on the base date as one start of the
    ''' program, then deletes the definition file and restores the init settings. The preview text is kept,
    ''' the settings window is answered with strPrinter and OK.
    ''' </summary>
    Private Sub subReport(ByVal subEdit As Action, ByVal strPrinter As String, ByVal ParamArray subSteps() As Action)
        ' Read before subEdit runs, so the Finally block restores the untouched settings even when
        ' the edit or a step fails.
        Dim bytIni() As Byte = File.ReadAllBytes(mstrIni)
        subLoadRows()
        ' The handler decides by window type. The settings window gets strPrinter and OK. The free
        ' selection window gets every item ticked and OK. Any other window that is not a print
        ' window is closed. A print window is read only when its TextBox has text.
        gOnWindow = Sub(frm)
                        If TypeOf frm Is FrmMT0223_設定 Then
                            frm.Controls.OfType(Of ComboBox).First.Text = strPrinter
                            CType(frm.AcceptButton, Button).PerformClick()
                        ElseIf TypeOf frm Is Frm自由選択 Then                            'every code ticked
                            Dim lst As CheckedListBox = frm.Controls.OfType(Of CheckedListBox).First
                            For intI As Integer = 0 To lst.Items.Count - 1
                                lst.SetItemChecked(intI, True)
                            Next
                            CType(frm.AcceptButton, Button).PerformClick()
                        ElseIf Not TypeOf frm Is mFrmRptPrint Then
                            frm.Close()
                        ElseIf frm.Controls.OfType(Of TextBox).First.Text <> "" Then   'プレビュー
                            mstrPreview = frm.Controls.OfType(Of TextBox).First.Text
                            frm.Close()
                        End If
                    End Sub
        Try
            ' subEdit runs outside subRun, so it can start the program itself, as the F5 test does
            ' to create the definition file.
            If subEdit IsNot Nothing Then subEdit()
            ' Each step is a separate subRun, which means a fresh start with every global reset.
            ' Only the definition and init files carry state from one step to the next, which the
            ' F6 test relies on.
            For Each subStep In subSteps
                subRun(Sub()
                           ' Set again at every start, because the screen opens with today's date
                           ' in this box.
                           gFrmプリント範囲.txt日付From.Text = "2026/12/15"
                           subStep()
                       End Sub)
            Next
        Finally
            File.Delete(mstrDef)
            File.WriteAllBytes(mstrIni, bytIni)
            gOnWindow = Nothing
            gDialogFile = Nothing
        End Try
    End Sub

    ''' <summary>The lines of a text with their runs of blanks as one space.</summary>
    Private Function fncLines(ByVal strText As String) As String()
        ' Blank lines are dropped before the blanks are collapsed. For example, "  店舗:   1  本店 "
        ' becomes "店舗: 1 本店".
        Return strText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Regex.Replace(s, "\s+", " ").Trim).ToArray
    End Function

    Private Function fncMsg() As String
        Return gFrmプリント範囲.CntFP.mcntFPstrMsg
    End Function

    <Fact>
    Public Sub F5_previews_each_store_then_the_store_totals()
        ' 部門 and 店舗 swap places on the screen: the conditions follow the screen position, not the item number;
        ' 店舗 is a free selection of flag 11 (every store ticked)
        subReport(Sub()
                      ' An empty start and end of the program writes the default definition file
                      ' that the next lines edit.
                      subRun(Sub()
                             End Sub)
                      Dim strText As String = File.ReadAllText(mstrDef, sjis)
                      ' In 店舗 the value after five commas changes from 0110 to 0250, and in 部門 it
                      ' changes from 0250 to 0110, so the two values swap. 店舗's third field
                      ' changes from 0001 to 0011. A pattern that does not match leaves the text
                      ' unchanged without any error.
                      strText = Regex.Replace(strText, "(<Xml店舗>([^,]*,){5})0110", "${1}0250")
                      strText = Regex.Replace(strText, "(<Xml店舗>[^,]*,[^,]*,)0001", "${1}0011")
                      File.WriteAllText(mstrDef, Regex.Replace(strText, "(<Xml部門>([^,]*,){5})0250", "${1}0110"), sjis)
                  End Sub, Nothing,
                  Sub()
                      subKey(5)
                      Assert.Equal({14, 14}, gFrmプリント範囲.CntFP.mcntFPintPbar)
                  End Sub)
        Dim strLines() As String = fncLines(mstrPreview)
        ' The order is checked: the three stores of tests/data.sql come first, then the store
        ' totals.
        Assert.Equal({"店舗: 1 本店", "店舗: 2 駅前店", "店舗: 3 郊外店", "店舗: 店舗合計"}, strLines.Where(Function(s) s.StartsWith("店舗:")))
        ' Four headers, each "頁 1 総頁 1", show that every store's part and the totals are each one
        ' page of their own.
        Assert.Equal(4, strLines.Count(Function(s) Regex.IsMatch(s, "^PGM-ID MT0223 VER Ver [\d.]+ SEQ 1 発 注 検 討 表 頁 1 総頁 1$")))
        ' The line two above the first store heading is the print date. The eight lines below it
        ' are the conditions, the 173-dash rule, the column titles and the first row.
        Dim intHead As Integer = Array.IndexOf(strLines, "店舗: 1 本店")
        Assert.StartsWith("印字日時 : ", strLines(intHead - 2))
        Assert.Equal({"部門: 0 ～ 9999 メーカー: 0 ～ 999999999", "基準日付: 2026/12/15 対象在庫 : -100 ～ 99999",
                      "分類: 0 ～ 9999", "店舗コード: 自由選択", "仕入先: 0 ～ 999999", Strings.StrDup(173, "-"),
                      "順位 商品 商品名称 メーカー メーカー名称 分類 部門 希望価 4週前 ３週前 2週前 １週前 今週 実績 現在庫",
                      "1 1 4901000000059 緑茶500ml 503 アオバ食品 3 30 140 140 6 7 9 8 10 40 84"}, strLines.Skip(intHead + 1).Take(8))
        ' ties of the five-week total (10 and 5) hide the rank of the second product
        Assert.Equal({"99999 1 4901000000059", "99999 2 4901000000011", "99999 3 4901000000042", "99999 4901000000028 ノートA5",
                      "99999 5 4901000000035", "99999 4901000000066 醤油せんべい"},
                     strLines.SkipWhile(Function(s) s <> "店舗: 店舗合計").Where(Function(s) s.StartsWith("99999")).Select(Function(s) String.Join(" ", s.Split(" "c).Take(3))))
    End Sub

    <Fact>
    Public Sub F6_prints_to_the_init_printer_and_after_ShiftF5_to_the_chosen_one_also_after_a_restart()
        Dim strIniPrn As String = Path.Combine(Path.GetTempPath, "MT0223初期プリンター.txt")
        Dim strSetPrn As String = Path.Combine(Path.GetTempPath, "MT0223設定プリンター.txt")
        Dim fncHead = Function() String.Join(" ", gFrmプリント範囲.CntHP.Controls.Cast(Of Control).Select(Function(c) c.Text))
        File.Delete(strIniPrn)
        File.Delete(strSetPrn)
        ' the init settings name a printer; its print number 999 starts again at 1
        subReport(Sub()
                      ' Any digits in XmlPrintNo are replaced, so the run starts from 999 whatever
                      ' the file held.
                      Dim strText As String = Regex.Replace(File.ReadAllText(mstrIni, sjis), "<XmlPrintNo>\d*<", "<XmlPrintNo>999<")
                      File.WriteAllText(mstrIni, strText.Replace("<Xmlプリンター />", "<Xmlプリンター>MT0223初期プリンター</Xmlプリンター>"), sjis)
                  End Sub,
                  "MT0223設定プリンター",
                  Sub()
                      ' Key 17 is Shift+F5. The settings window it opens is answered with
                      ' "MT0223設定プリンター", and the choice must be saved in the definition file.
                      subKey(6)
                      Assert.Equal("プリント中...", fncMsg())
                      subKey(17)
                      Assert.Contains("MT0223設定プリンター", fncHead())
                      Assert.Contains("<Xmlプリンター>MT0223設定プリンター</Xmlプリンター>", File.ReadAllText(mstrDef, sjis))
                  End Sub,
                  Sub()
                      ' This is a new start, so the header can show the chosen printer only by
                      ' reading it back from the definition file.
                      Assert.Contains("MT0223設定プリンター", fncHead())
                      subKey(6)
                  End Sub)
        ' Each printer's output file is paired with the sequence number its second line must show.
        ' The number 999 wraps to 1 for the first print and 2 for the second.
        For Each udt In {(strIniPrn, "SEQ 1"), (strSetPrn, "SEQ 2")}
            Dim strLines() As String = fncLines(File.ReadAllText(udt.Item1))
            Assert.Equal({"==== 1 / 4 ====", "==== 2 / 4 ====", "==== 3 / 4 ====", "==== 4 / 4 ===="}, strLines.Where(Function(s) s.StartsWith("====")))
            Assert.Contains(udt.Item2 & " 発 注 検 討 表", strLines(1))
            Assert.Contains("99999 3 4901000000042 歯ブラシ 501 サクラ製作所 2 20 150 22 1 1 2 2 4 10 10", strLines)
            File.Delete(udt.Item1)
        Next
    End Sub

    <Fact>
    Public Sub F7_exports_the_pages_as_PDF_and_cancel_gives_message_23()
        Dim strPdf As String = Path.Combine(Path.GetTempPath, "mt0223_report.PDF")
        Dim strOffer As String = Nothing, lstMsg As New List(Of String)
        ' The folder has no trailing separator. It is written to XmlPDF_PATH and expected back as
        ' the dialog's offered directory.
        Dim strFolder As String = Path.GetTempPath.TrimEnd("/"c, "\"c)
        File.Delete(strPdf)
        subReport(Sub() File.WriteAllText(mstrIni, File.ReadAllText(mstrIni, sjis).Replace("<XmlPDF_PATH />", "<XmlPDF_PATH>" & strFolder & "</XmlPDF_PATH>"), sjis),
                  Nothing,
                  Sub()
                      ' Wraps the dialog function installed by subReset, so the offered directory
                      ' and file name are recorded before the usual answer is given. The wrapper
                      ' lasts only for this start.
                      Dim fncAnswer = gobjCommDB.mfncFileDialog
                      gobjCommDB.mfncFileDialog = Function(dlg)
                                                      strOffer = dlg.InitialDirectory & "|" & dlg.FileName
                                                      Return fncAnswer(dlg)
                                                  End Function
                      ' The first F7 is answered with strPdf. The second is cancelled because
                      ' gDialogFile is Nothing.
                      gDialogFile = strPdf
                      subKey(7)
                      lstMsg.Add(fncMsg())
                      gDialogFile = Nothing
                      subKey(7)
                      lstMsg.Add(fncMsg())
                  End Sub)
        ' Both dialogs write strOffer, so this checks what the second one offered.
        Assert.Equal(strFolder & "|発注検討表_MT0223.PDF", strOffer)
        Assert.Equal({"ＰＤＦ出力中...", "ＰＤＦ出力をキャンセルしました。"}, lstMsg)
        Try
            Assert.StartsWith("%PDF-", File.ReadAllText(strPdf))
            ' Needs pdftotext on the path. The "-" argument sends the text to standard output, and
            ' -layout keeps each row on one line for the checks below.
            Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & strPdf & """ -") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = Encoding.UTF8}
            Using prc As Diagnostics.Process = Diagnostics.Process.Start(psi)
                Dim strLines() As String = fncLines(prc.StandardOutput.ReadToEnd)
                Assert.Equal("", prc.StandardError.ReadToEnd)
                Assert.Equal(4, strLines.Count(Function(s) s.StartsWith("PGM-ID MT0223")))
                Assert.Contains("1 1 4901000000059 緑茶500ml 503 アオバ食品 3 30 140 140 6 7 9 8 10 40 84", strLines)
                Assert.Equal("店舗: 店舗合計", strLines.Last(Function(s) s.StartsWith("店舗:")))
            End Using
        Finally
            ' Removed even when an assertion fails, so a stale PDF cannot satisfy a later run.
            File.Delete(strPdf)
        End Try
    End Sub

End Class
