''' <summary>
''' Start (Load) and the shared parts: common DB object and date helper.
''' </summary>
Public Class CommonTest

    ''' <summary>
    ''' The start writes this definition file when it is absent; the Load test deletes it before and
    ''' after, so its own run checks the written default.
    ''' </summary>
    Private ReadOnly mstrDefFile As String = Path.Combine(OutDir, "INI", "MT0223_発注検討表.xml")

    <Fact>
    Public Sub Load_writes_the_definition_file_when_absent_and_reads_it_back()
        ' Deleting the file first makes the start write the default definition, and the assertions
        ' that follow read those values back.
        File.Delete(mstrDefFile)
        ' The 4 and 20 expected below for gint期首 and gint締日 match this SYSTM row.
        subSql("DELETE FROM SYSTM; DELETE FROM SNAME WHERE MAIN = 999; INSERT INTO SYSTM VALUES (1, 4, 20); INSERT INTO SNAME VALUES (1, 999, 40, '', 1)")
        subRun(Sub() Assert.Equal("発 注 検 討 表", gudt項目Data(0).mstrMemo1.TrimEnd))
        subLoadRows()
        Assert.Equal({4, 20, 1}, {gint期首, gint締日, gintSyohnTenpoLock})
        Assert.True(File.Exists(mstrDefFile))
        Assert.Equal(1, gudt項目Data(1).mintFlag)
        Assert.Equal(99999, gudt項目Data(1).mlngInitTo)
        Assert.Equal(-100, gudt項目Data(14).mlngInitFrom)
        Assert.Equal("zzzzzzzzzzzzzzz", gudt項目Data(16).mstrInitTo)
        Assert.Equal("店舗合計", gudtチェックボックス項目Data(1).mstrchkNm2)
        Assert.Equal("今週", gudt帳票ヘッダー項目Data(1).mstrHeaderNm16)

        Dim sjis = Encoding.GetEncoding("Shift_JIS")
        ' The definition is kept in Shift_JIS, so the edit reads and writes it in that encoding;
        ' the next run showing the edited label shows that the file is read back rather than
        ' rebuilt.
        File.WriteAllText(mstrDefFile, File.ReadAllText(mstrDefFile, sjis).Replace("店舗コード*:", "店コード*:"), sjis)
        Try
            subRun(Sub() Assert.Equal("店コード*:   ", gudt項目Data(1).mstrName))

            ' With malformed XML the lambda must never run because the screen does not open, and
            ' the read-failure message must appear instead.
            File.WriteAllText(mstrDefFile, "<XmlData><broken", sjis)
            subRun(Sub() Assert.Fail("the screen must not open"))
            Assert.Contains(gMsgBoxes, Function(s) s.Contains("画面定義ファイルを読み込めませんでした。"))
        Finally
            File.Delete(mstrDefFile)
        End Try
    End Sub

    <Fact>
    Public Sub Week_range_follows_the_week_start_day()
        ' 2026/12/15 is a Tuesday: with mint週開始 = 1 its week runs from Monday 12/14 to Sunday
        ' 12/20, and with 0 the week of Friday 2027/01/01 runs from Sunday 2026/12/27 to Saturday
        ' 2027/01/02, across the year end.
        Dim obj As New cls日付管理 With {.mint週開始 = 1, .mintStartDate = 20261215}
        obj.Fnc日付範囲取得()
        Assert.Equal({20261214, 20261220}, {obj.mintStart週日付, obj.mintEnd週日付})
        obj.mint週開始 = 0 : obj.mintStartDate = 20270101
        obj.Fnc日付範囲取得()
        Assert.Equal({20261227, 20270102}, {obj.mintStart週日付, obj.mintEnd週日付})
    End Sub

    <Fact>
    Public Sub Closing_month_runs_from_the_day_after_the_closing_day()
        ' With closing day 20, 2027/01/10 falls in the period 2026/12/21 to 2027/01/20, and the
        ' first day of that period gives the same range; closing day 0 gives the calendar month,
        ' here February 2028, which ends on the 29th.
        Dim obj As New cls日付管理 With {.mint締日 = 20, .mintStartDate = 20270110}
        obj.Fnc年月範囲取得()
        Assert.Equal({20261221, 20270120}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj.mintStartDate = 20261221
        obj.Fnc年月範囲取得()
        Assert.Equal({20261221, 20270120}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj.mint締日 = 0 : obj.mintStartDate = 20280210
        obj.Fnc年月範囲取得()
        Assert.Equal({20280201, 20280229}, {obj.mintStart月日付, obj.mintEnd月日付})
    End Sub

    Private Function fncCommDB() As clsCommDB
        Dim objDB As New clsCommDB With {.mstrPATH = OutDir.TrimEnd("/"c, "\"c), .mstrCSV_Write_Filter_Chk = ".CSV"}
        Assert.True(objDB.pfc共通開始(Nothing))
        Assert.True(objDB.pfcDBOpen())
        Return objDB
    End Function

    <Fact>
    Public Sub Messages_come_from_the_MSG_table()
        Dim objDB = fncCommDB()
        Assert.True(objDB.FncGET_MSG(17, 17))
        Assert.Equal("入力エラーが残っています。", objDB.mstrMsg_1)
        Assert.False(objDB.FncGET_MSG(999, 999))
        objDB.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub File_choice_statuses_and_line_writer()
        Dim objDB = fncCommDB()
        Dim strFile = Path.Combine(Path.GetTempPath(), "mt0223_choice")
        File.Delete(strFile & ".CSV")
        ' The hook replaces the file dialog and returns a name with no extension; the expected
        ' file name shows ".CSV", the filter set in fncCommDB, added to it.
        objDB.mfncFileDialog = Function(dlg)
                                   dlg.FileName = strFile
                                   Return DialogResult.OK
                               End Function
        objDB.pfcCSV_Write_Main()
        Assert.Equal(0, objDB.mintCSV_Write_Status)
        Assert.Equal(strFile & ".CSV", objDB.mstrCSV_Write_File_Name)
        Assert.Equal(Path.GetTempPath().TrimEnd("/"c), objDB.mstrCSV_Write_Path)

        ' False starts the file afresh and True appends, as the two ReadAllLines checks show: the
        ' third call leaves only its own text.
        Assert.True(objDB.pfcCSV_Write_Item("MT0223", False, "題名" & ControlChars.CrLf))
        Assert.True(objDB.pfcCSV_Write_Item("MT0223", True, "1,2,"))
        Assert.Equal({"題名", "1,2,"}, File.ReadAllLines(strFile & ".CSV", Encoding.GetEncoding("Shift_JIS")))
        Assert.True(objDB.pfcCSV_Write_Item("MT0223", False, "新"))
        Assert.Equal({"新"}, File.ReadAllLines(strFile & ".CSV", Encoding.GetEncoding("Shift_JIS")))

        ' An exclusive handle on the file makes the choice report status 1 and the write fail; a
        ' cancelled dialog gives status 2, and a usable choice gives 0.
        Using fs As New FileStream(strFile & ".CSV", FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            objDB.pfcCSV_Write_Main()
            Assert.Equal(1, objDB.mintCSV_Write_Status)
            Assert.False(objDB.pfcCSV_Write_Item("MT0223", True, "x"))
        End Using

        objDB.mfncFileDialog = Function(dlg) DialogResult.Cancel
        objDB.pfcCSV_Write_Main()
        Assert.Equal(2, objDB.mintCSV_Write_Status)
        objDB.mcnnMate.Close()
    End Sub

End Class
