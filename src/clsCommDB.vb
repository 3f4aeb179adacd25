''' <summary>
''' 共通ＤＢオブジェクト：初期設定ファイル、データベース接続、メッセージ、ＣＳＶ／ＰＤＦ書出先の選択
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' INI\初期設定.xml の内容（XmlSerializer で読み書きする）
    ''' </summary>
    Public Structure udtXml初期設定
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Filled as a whole by pfc共通開始 and written back by psb共通終了; a failed read leaves the previous
    ''' contents in place.
    ''' </summary>
    Public Xml初期設定 As udtXml初期設定
    ''' <summary>
    ''' Joined directly to mstr初期設定_File, which starts with a backslash, so a folder X gives
    ''' X\INI\初期設定.xml.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>
    ''' This is a separate connection object from the module's mcnnMate; pfcGetSysdate and
    ''' FncGET_MSG need pfcDBOpen to open it first.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String
    ''' <summary>
    ''' Print sequence loaded from XmlPrintNo and saved back by psb共通終了, so the numbering carries
    ''' across runs.
    ''' </summary>
    Public mintPrintSEQ_999 As Integer

    'ＣＳＶ／ＰＤＦ書出先
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    ''' <summary>
    ''' Outcome of pfcCSV_Write_Main; callers read it after each call, since that Sub returns
    ''' nothing.
    ''' </summary>
    Public mintCSV_Write_Status As Integer
    ''' <summary>
    ''' ファイル選択画面を開く処理。テストでは選択結果を返す関数に置き換える。
    ''' </summary>
    Public mfncFileDialog As Func(Of SaveFileDialog, DialogResult) = Function(dlg) dlg.ShowDialog()

    Private mstr初期設定_File As String = "\INI\初期設定.xml"
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Private serializer As New XmlSerializer(GetType(udtXml初期設定))

    ''' <summary>
    ''' 初期設定ファイルを読み込む。無いか読めなければ False。
    ''' </summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        Try
            Using srRead_File As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                Xml初期設定 = serializer.Deserialize(srRead_File)
            End Using
            ' Val turns empty or non-numeric text into 0 and keeps a leading number, so "12x"
            ' gives 12; a value too large for Integer fails here and the function returns False.
            mintPrintSEQ_999 = Val(Xml初期設定.XmlPrintNo)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 初期設定ファイルを書き戻す（印刷ＳＥＱを含む）
    ''' </summary>
    Public Sub psb共通終了()
        Xml初期設定.XmlPrintNo = CStr(mintPrintSEQ_999)
        ' Overwrites the file; unlike the read there is no Try, so a write error reaches the
        ' caller.
        Using swWrite_File As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
            serializer.Serialize(swWrite_File, Xml初期設定)
        End Using
    End Sub

    Public Function pfcDBOpen() As Boolean
        Try
            ' Any failure, such as a bad connection string taken from Xmlオラクル, is reduced to
            ' False.
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' データベースの日付（yyyyMMdd）と時刻（HHmmss）
    ''' </summary>
    Public Sub pfcGetSysdate()
        ' In PostgreSQL NOW() is fixed for the transaction, so the date and the time come from the
        ' same instant.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT TO_CHAR(NOW(), 'YYYYMMDD'), TO_CHAR(NOW(), 'HH24MISS')", mcnnMate)
            Using rdr = cmd.ExecuteReader()
                ' A SELECT without FROM always yields one row, so the result of Read is not
                ' checked.
                rdr.Read()
                mintSYSDATE = CInt(rdr.GetString(0))
                ' HH24MISS keeps leading zeros, but CInt drops them: a time string 093005 becomes
                ' 93005.
                mintSYSDATE_Time = CInt(rdr.GetString(1))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' メッセージ番号 intFrom～intTo の最初のメッセージを mstrMsg_1 に入れる。見つかれば True。
    ''' </summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        mstrMsg_1 = ""
        ' BETWEEN is inclusive, and ORDER BY with LIMIT 1 picks the lowest number in range; an
        ' intFrom above intTo finds nothing.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT MSG_1 FROM MSG WHERE MSG_NO BETWEEN @FROM AND @TO ORDER BY MSG_NO LIMIT 1", mcnnMate)
            cmd.Parameters.AddWithValue("FROM", intFrom)
            cmd.Parameters.AddWithValue("TO", intTo)
            Dim objMsg As Object = cmd.ExecuteScalar()
            ' Nothing means no row matched; DBNull means the matched row's MSG_1 is null.
            If objMsg Is Nothing OrElse IsDBNull(objMsg) Then
                Return False
            End If
            mstrMsg_1 = CStr(objMsg)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' 書出先ファイルを選ぶ。mintCSV_Write_Status 0:選択 1:ファイル使用中 2:キャンセル 3:その他エラー
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                ' Existing files are accepted without asking; the exclusive open below reports a
                ' file that is in use.
                dlg.OverwritePrompt = False
                ' Any result other than OK, including Cancel, is reported as status 2.
                If mfncFileDialog(dlg) <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' The extension check ignores case: with .csv required, data.CSV is kept and data
            ' becomes data.csv; a Nothing check string throws and ends as status 3.
            If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
            End If
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            If File.Exists(mstrCSV_Write_File_Name) Then
                ' Opened with no sharing and closed at once, only to test the lock; if another
                ' process holds the file, IOException gives status 1.
                Using fs As New FileStream(mstrCSV_Write_File_Name, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
            End If
            mintCSV_Write_Status = 0
        Catch ex As IOException
            mintCSV_Write_Status = 1
        Catch ex As Exception
            ' Covers everything that is not an IOException, such as UnauthorizedAccessException
            ' for a denied folder.
            mintCSV_Write_Status = 3
        End Try
    End Sub

    ''' <summary>
    ''' 1行書き込む（Shift_JIS）。blnAppend False で新規作成。書込み失敗で False。
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Writes to the name chosen by pfcCSV_Write_Main, so that must run first; blnAppend
            ' False truncates or creates the file.
            Using swWrite_File As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                swWrite_File.Write(strData)
                ' Adds CrLf only when it is missing, so each call's text ends with exactly one
                ' CrLf.
                If Not strData.EndsWith(ControlChars.CrLf) Then
                    swWrite_File.Write(ControlChars.CrLf)
                End If
            End Using
            Return True
        Catch ex As IOException
            Return False
        End Try
    End Function

End Class
