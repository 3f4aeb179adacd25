Imports System.Text.RegularExpressions

''' <summary>
''' The data side: F8 through mFrmMT0223's own handlers on the rows of tests/data.sql (base date 2026/12/15).
''' </summary>
Public Class DataTest

    ''' <summary>
    ''' fncCsv deletes this file before each run, so its absence afterwards means the run wrote
    ''' nothing.
    ''' </summary>
    Private ReadOnly mstrCsv As String = Path.Combine(Path.GetTempPath(), "mt0223_data.csv")
    Private ReadOnly sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Loads the rows, edits the default definition file when a pattern is given, enters the base date, runs the
    ''' steps and returns the lines of the CSV file (Nothing when none was written). The init settings are restored.
    ''' </summary>
    Private Function fncCsv(ByVal subSteps As Action, Optional ByVal strPattern As String = Nothing, Optional ByVal strRepl As String = "") As String()
        Dim strDef As String = Path.Combine(OutDir, "INI", "MT0223_発注検討表.xml")
        Dim strIni As String = Path.Combine(OutDir, "INI", "初期設定.xml")
        ' The init settings are saved as raw bytes and written back in Finally, so settings a run
        ' changes do not carry into the next test.
        Dim bytIni() As Byte = File.ReadAllBytes(strIni)
        subLoadRows()
        File.Delete(mstrCsv)
        gDialogFile = mstrCsv
        If strPattern IsNot Nothing Then
            ' With no definition file yet, one empty run makes the start write the default, so the
            ' regex has text to edit.
            If File.Exists(strDef) = False Then subRun(Sub()
                                                       End Sub)
            ' In the patterns used here, group 1 keeps the element tag and its first two
            ' comma-separated fields, and only the third field is replaced.
            File.WriteAllText(strDef, Regex.Replace(File.ReadAllText(strDef, sjis), strPattern, strRepl), sjis)
        End If
        Try
            subRun(Sub()
                       gFrmプリント範囲.txt日付From.Text = "2026/12/15"
                       subSteps()
                   End Sub)
        Finally
            ' Only an edited definition is deleted, so the next edit starts from a freshly written
            ' default; gOnWindow is cleared because one test installs a handler for opened
            ' windows.
            If strPattern IsNot Nothing Then File.Delete(strDef)
            File.WriteAllBytes(strIni, bytIni)
            gOnWindow = Nothing
        End Try
        Return If(File.Exists(mstrCsv), File.ReadAllLines(mstrCsv, sjis), Nothing)
    End Function

    <Fact>
    Public Sub F8_writes_products_ranked_per_store_then_store_totals()
        Dim lstOffer As New List(Of String), lstMsg As New List(Of String)
        Dim strLines() As String = fncCsv(
            Sub()
                Dim fncAnswer = gobjCommDB.mfncFileDialog
                ' The wrapper records the folder and file name offered each time, then answers as
                ' the previous hook would.
                gobjCommDB.mfncFileDialog = Function(dlg)
                                                lstOffer.Add(dlg.InitialDirectory & "|" & dlg.FileName)
                                                Return fncAnswer(dlg)
                                            End Function
                subKey(8)
                lstMsg.Add(gFrmプリント範囲.CntFP.mcntFPstrMsg)
                ' The expected second message is the cancel one, so with gDialogFile cleared the
                ' dialog is answered with Cancel.
                gDialogFile = Nothing
                subKey(8)
                lstMsg.Add(gFrmプリント範囲.CntFP.mcntFPstrMsg)
                gDialogFile = mstrCsv
                ' Holding the CSV open without sharing makes the third F8 report that the file is
                ' open.
                Using fs As New FileStream(mstrCsv, FileMode.Open, FileAccess.Read, FileShare.None)
                    subKey(8)
                End Using
                lstMsg.Add(gFrmプリント範囲.CntFP.mcntFPstrMsg)
            End Sub)
        Assert.Equal({"書き込み完了", "ファイル書込をキャンセルしました。", "ファイルがオープンされています。"}, lstMsg)
        ' The first offer carries the default name; both later offers are in the folder of the
        ' file written first, even after the cancelled attempt.
        Assert.EndsWith("|発注検討表_MT0223.csv", lstOffer(0))
        Assert.Equal(Enumerable.Repeat(Path.GetDirectoryName(mstrCsv) & "|発注検討表_MT0223.csv", 2), lstOffer.Skip(1))
        ' Within each store, rows go in descending order of 実績, the sum of the five weekly columns
        ' (緑茶500ml: 6+7+9+8+10 = 40), and the tie at 10 in the totals puts 歯ブラシ ahead of ノートA5;
        ' the 99999 rows add the stores, e.g. ボールペン黒 35+6 = 41, 15+6 = 21 and stock 55+15 = 70.
        ' Store 3's ノートA5 is listed with no sales.
        Assert.Equal({"発注検討表(MT0223)",
                      "店舗,店舗名称,順位,商品,メーカー,メーカー名称,商品名称,分類,部門,希望価,,実績,4週前,３週前,2週前,１週前,今週,現在庫,",
                      "1,本店,1,4901000000059,503,アオバ食品,緑茶500ml,3,30,140,140,40,6,7,9,8,10,84,",
                      "1,本店,2,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,35,15,1,2,3,4,5,55,",
                      "1,本店,3,4901000000028,502,ミドリ工業,ノートA5,1,10,180,18,10,2,0,6,0,2,35,",
                      "1,本店,4,4901000000035,502,ミドリ工業,台所用洗剤,2,20,398,35,5,1,1,1,1,1,5,",
                      "2,駅前店,1,4901000000042,501,サクラ製作所,歯ブラシ,2,20,150,22,10,1,1,2,2,4,10,",
                      "2,駅前店,2,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,6,6,0,0,0,3,3,15,",
                      "2,駅前店,3,4901000000066,503,アオバ食品,醤油せんべい,3,30,250,5,5,0,0,5,0,0,-4,",
                      "3,郊外店,1,4901000000028,502,ミドリ工業,ノートA5,1,10,180,0,0,0,0,0,0,0,7,",
                      "99999,店舗合計,1,4901000000059,503,アオバ食品,緑茶500ml,3,30,140,140,40,6,7,9,8,10,84,",
                      "99999,店舗合計,2,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,41,21,1,2,3,7,8,70,",
                      "99999,店舗合計,3,4901000000042,501,サクラ製作所,歯ブラシ,2,20,150,22,10,1,1,2,2,4,10,",
                      "99999,店舗合計,4,4901000000028,502,ミドリ工業,ノートA5,1,10,180,18,10,2,0,6,0,2,42,",
                      "99999,店舗合計,5,4901000000035,502,ミドリ工業,台所用洗剤,2,20,398,35,5,1,1,1,1,1,5,",
                      "99999,店舗合計,6,4901000000066,503,アオバ食品,醤油せんべい,3,30,250,5,5,0,0,5,0,0,-4,"}, strLines)
    End Sub

    <Fact>
    Public Sub Ranges_stock_range_and_check_boxes_narrow_the_rows()
        ' 品番 (text values) turned on in the definition; store 3 out, 分類/部門/メーカー drop 20-30, 仕入先 drops 200, stock 0-50 drops 4901000000011 (70)
        Dim strLines() As String = fncCsv(
            Sub()
                With gFrmプリント範囲
                    For Each udt In {(.txt店舗From, "1"), (.txt店舗To, "2"), (.txt分類From, "1"), (.txt分類To, "2"), (.txt部門From, "10"),
                                     (.txt部門To, "20"), (.txt仕入先From, "100"), (.txt仕入先To, "100"), (.txtメーカーFrom, "501"),
                                     (.txtメーカーTo, "502"), (.txt品番From, "A"), (.txt品番to, "O"), (.txtレポートFrom, "0"), (.txtレポートTo, "50")}
                        udt.Item1.Text = udt.Item2
                    Next
                    .chk1_1.Checked = False
                End With
                subKey(8)
            End Sub, "(<Xml品番>[^,]*,[^,]*,)0000", "${1}0001")
        ' Skip(2) drops the title and header lines; only a 99999 line is expected, and its stock
        ' 35 is store 1's alone because store 3 is outside the range.
        Assert.Equal({"99999,店舗合計,1,4901000000028,502,ミドリ工業,ノートA5,1,10,180,18,10,2,0,6,0,2,35,"}, strLines.Skip(2))
    End Sub

    <Fact>
    Public Sub Free_selection_of_departments_and_seasons_narrows_the_rows()
        ' Each window opened during the run gets this handler: it ticks the list items whose first
        ' six characters are in the set, then confirms with the form's accept button.
        gOnWindow = Sub(frm)
                        Dim lst As CheckedListBox = frm.Controls.OfType(Of CheckedListBox).First
                        For intI As Integer = 0 To lst.Items.Count - 1
                            lst.SetItemChecked(intI, {"000010", "000030", "000001", "000002"}.Contains(Left(lst.Items(intI), 6)))
                        Next
                        CType(frm.AcceptButton, Button).PerformClick()
                    End Sub
        ' 部門 10 and 30, seasons 1 and 2: 4901000000066 (部門 30, season 4) goes only through the season
        Dim strLines() As String = fncCsv(
            Sub()
                For Each intItem In {6, 19}
                    ' Focus goes to the read-only boxes tagged 6 and then 19; Application.DoEvents
                    ' lets the focus handling, and any window it opens, run before the next box.
                    gFrmプリント範囲.Controls.OfType(Of TextBox).First(Function(t) t.ReadOnly And CInt(t.Tag) = intItem).Focus()
                    Application.DoEvents()
                Next
                subKey(8)
            End Sub, "(<Xml(部門|季節)>[^,]*,[^,]*,)000[01]", "${1}0010")
        ' Each row is reduced to its store and the last two digits of its product code, e.g. 1:59
        ' for 緑茶500ml in store 1.
        Assert.Equal({"1:59", "1:11", "1:28", "2:11", "3:28", "99999:59", "99999:11", "99999:28"},
                     strLines.Skip(2).Select(Function(s) s.Split(","c)(0) & ":" & Right(s.Split(","c)(3), 2)))
    End Sub

    <Fact>
    Public Sub Rank_range_keeps_products_sold_within_it_this_week()
        ' this week 3 to 5: store 1 4901000000011 (5), store 2 4901000000011 (3) and 4901000000042 (4)
        Dim strLines() As String = fncCsv(
            Sub()
                ' Ranks are renumbered from 1 within each store after this filter: ボールペン黒, second
                ' in store 1 in the unfiltered output, becomes 1.
                gFrmプリント範囲.txt委託From.Text = "3"
                gFrmプリント範囲.txt委託To.Text = "5"
                subKey(8)
            End Sub, "(<Xml委託>[^,]*,[^,]*,)0000", "${1}0001")
        Assert.Equal({"1,本店,1,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,35,15,1,2,3,4,5,55,",
                      "2,駅前店,1,4901000000042,501,サクラ製作所,歯ブラシ,2,20,150,22,10,1,1,2,2,4,10,",
                      "2,駅前店,2,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,6,6,0,0,0,3,3,15,",
                      "99999,店舗合計,1,4901000000011,501,サクラ製作所,ボールペン黒,1,10,120,41,21,1,2,3,7,8,70,",
                      "99999,店舗合計,2,4901000000042,501,サクラ製作所,歯ブラシ,2,20,150,22,10,1,1,2,2,4,10,"}, strLines.Skip(2))
    End Sub

    <Fact>
    Public Sub No_matching_rows_give_message_15_and_no_file()
        ' Stores 5 to 9 have no rows, so no CSV is written and fncCsv returns Nothing; the only
        ' message is the no-data one.
        Assert.Null(fncCsv(Sub()
                               gFrmプリント範囲.txt店舗From.Text = "5"
                               gFrmプリント範囲.txt店舗To.Text = "9"
                               subKey(8)
                           End Sub))
        Assert.Equal({"対象データがありません。"}, gMsgBoxes.Select(Function(s) s.Trim))
    End Sub

    <Fact>
    Public Sub Cancel_in_the_aggregation_window_ends_the_run()
        Assert.Null(fncCsv(Sub()
                               ' Pressing 中止 as soon as the aggregation window is shown must set
                               ' gblnCancel and end F8 with neither a file nor a message.
                               AddHandler gFrm集計明細.Shown, Sub() gFrm集計明細.Controls.OfType(Of Button).First(Function(b) b.Text = "中止").PerformClick()
                               subKey(8)
                               Assert.True(gFrm集計明細.gblnCancel)
                           End Sub))
        Assert.Empty(gMsgBoxes)
    End Sub

    <Fact>
    Public Sub Stock_pass_signs_each_KBN()
        subLoadRows()
        Dim lstRows As New List(Of String)
        subRun(Sub()
                   With gFrm集計明細
                       ' The aggregation window is driven directly: item 41 and KBN 1, 7, 8, 9, 10
                       ' and 11 are switched on, each counted with intTotal41 = 1 except KBN 11,
                       ' which is counted with -1.
                       .subPara_new()
                       .gPara取得(41).blnGetFlag = True
                       For Each intKbn In {1, 7, 8, 9, 10, 11}
                           .gPara取得(intKbn).blnGetFlag = True
                           .gPara取得(intKbn).intTotal41 = If(intKbn = 11, -1, 1)
                       Next
                       .ShowDialog()
                       Assert.False(.gblnCancel)
                       For Each r As DataRow In .gudtOutTable_1.Rows
                           ' Product codes are cut to their last two digits, so 4901000000011
                           ' appears as 11.
                           lstRows.Add(r("GTENPO") & "/" & CLng(r("GSYOHN")) Mod 100 & "=" & CInt(r("TOT1_KOSU")))
                       Next
                   End With
               End Sub)
        ' 1/11: 50 + 20 - 15 (KBN 5 not counted); 3/35 has only a KBN 5 row and is left out
        Assert.Equal({"1/11=55", "1/28=35", "1/35=5", "1/59=84", "2/11=15", "2/42=10", "2/66=-4", "3/28=7"}, lstRows)
    End Sub

End Class
