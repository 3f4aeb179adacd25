' Hosts a weekly sales and stock report. Load shares one database connection and the common DB
' object with the helpers, copies the initial settings into globals and loads the screen
' definition XML, writing defaults when the file is missing. Shown wires the range screen's events
' to handlers here and blocks in its ShowDialog. When that returns, it closes this form so
' FormClosed saves settings and releases the globals. An output key runs modal aggregation passes
' through gFrm集計明細 and merges each into gdtbMain by store and product, with store 99999 as the
' all-store total. The table is then filtered, sorted, ranked and sent to print, PDF or CSV.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' A hidden host. The designer makes it 104 by 19, with no taskbar entry. The working
''' screen is gFrmプリント範囲, opened modally from Shown, and this form's handlers do the data work.
''' </summary>
Public Class mFrmMT0223
    Inherits System.Windows.Forms.Form


    '******************************************************************************
    '   変数定義
    '******************************************************************************
    Private mblnDBOpen As Boolean                         'DB A
    ''' <summary>
    ''' Path of the screen definition file, relative to the program folder. It is appended directly
    ''' to gstrAPL_PATH, so it starts with the separator. Shown also hands it to the range screen.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT0223_発注検討表.xml"  'ファイル名
    ''' <summary>
    ''' Full definition path, built when the file is read. The same path is used to write the
    ''' default file when none exists, so the next start reads back what was written.
    ''' </summary>
    Private mstrXml画面定義_File As String                'ファイル名
    ''' <summary>
    ''' Shift_JIS is used both for reading and for writing the definition file, so a file this code
    ''' writes always parses with the same encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Each field of this structure holds one comma-separated record. It is filled either by
    ''' deserializing the file or by subXML_NoFile, and subXml_to_項目Data then splits it into the
    ''' global item arrays.
    ''' </summary>
    Public mXml画面定義 As XmlData                        '構造体定義
    ''' <summary>
    ''' One serializer for XmlData serves both the read path and the write path. Files therefore
    ''' have to keep the element names of the structure's public fields.
    ''' </summary>
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Running count of rows returned by the aggregation passes. At the end of Fncデータ取得実行 it is
    ''' overwritten with the row count of gdtbMain, and that final value decides the no-data case.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox    'カレントテキストボックス
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line argument text, read in Load. subXml_to_項目Data splits it into
    ''' gudtCommandData after the XML is parsed.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Event id of the item that last raised the Got event. gFrmプリント範囲_Got compares against it so
    ''' that repeated focus on the same item does nothing.
    ''' </summary>
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    ''' <summary>
    ''' Set once the season free-selection screen has been opened. Nothing in this file clears it,
    ''' so the screen opens at most once per run.
    ''' </summary>
    Private mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Definition record layout. In every field, element 0 of the comma-split text is a placeholder
    ''' and parsing starts at index 1. A record with fewer fields than its parser indexes raises an
    ''' exception, and the read path catches that.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String

        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' Printer name from the definition. It is empty in the default file. When not blank it is
        ''' shown in header slot 11, and it is always copied to gstrPrinterNm.
        ''' </summary>
        Public Xmlプリンター As String
    End Structure

    ''-------------------------------------------------------------------------------
    '' <関数名>Main</関数名>
    '' <機能>Mainプロシージャを実行する事で初めにとる処理</機能>
    ''-------------------------------------------------------------------------------
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop on the hidden host. The loop ends when Shown closes this form
        ' after the range screen's modal session returns.
        Dim frmMain As mFrmMT0223 = New mFrmMT0223
        Application.Run(frmMain)
    End Sub

    ''' <summary>
    ''' Copies the staff number, staff level and last CSV path into the initial-settings object
    ''' before psb共通終了 runs, so the values changed during the session are the ones passed on. Format
    ''' pads the staff number to five digits, for example 42 becomes "00042".
    ''' </summary>
    Private Sub mFrmMT0223_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '初期ファイル書き込み処理
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通psb終了処理
        gobjCommDB.psb共通終了()

        ' The connection is closed only when Load opened it. If Load reused a connection that was
        ' already open, that connection is left open for its owner.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()               'DBClose
        End If


        ' Drops every global helper and form reference. Code that runs after this and touches them
        ' will find Nothing.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjSyohn = Nothing
        gobjSyohn_h = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
        gobjSNAME = Nothing
    End Sub

    ''-------------------------------------------------------------------------------
    '' <関数名>mFrmMT0223_Load</関数名>
    '' <機能>フォームロード時の初期処理を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub mFrmMT0223_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'プログラムＩＤ、ＶＥＲ取得
        gstrVER = "Ver " & Me.ProductVersion
        ' The application path must be set on the common object before pfc共通開始 runs, since the
        ' common start-up uses mstrPATH.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        'コモンＤＢ共通開始処理
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End stops the process at once, so the form never shows; the Exit Sub that follows is
            ' not reached.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
            Exit Sub
        End If

        ' When the shared connection is closed, the common object opens one and this form records
        ' that it owns it. Otherwise the open connection is handed to the common object and
        ' ownership stays elsewhere, which is what FormClosed checks.
        If mcnnMate.State = ConnectionState.Closed Then
            'DBOpen
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
                Exit Sub
            End If
            mcnnMate = gobjCommDB.mcnnMate                'DBOpen
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        'CLSとのコネクション
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn_h.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        'CLSとのＣＯＭＭＯＮＤＢオブジェクト
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn_h.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB      'フォームとのオブジェクト


        gobjSNAME.mobjcommDB = gobjCommDB

        '日付取得
        gobjCommDB.pfcGetSysdate()                    '日付取得（Oracle)
        gintSTART_Date = gobjCommDB.mintSYSDATE       'システム日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time  'システム時刻
        '初期ファイルレイアウトから取得設定
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' The lock value defaults to 0. It is replaced by VALUE1 of the other-name record for this
        ' company and the fixed key pair only when the lookup succeeds. Convert.ToInt32 rounds a
        ' decimal to the nearest integer and throws when it is out of Int32 range.
        gintSyohnTenpoLock = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get = True Then
                gintSyohnTenpoLock = System.Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        ' Passes the lock value to the product helper before any product lookup runs.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock


        'XMLからのパラメータを取得
        mstrCommand = Command()

        '画面定義ファイル読み込み
        Call subXml_画面定義_Read()
        ' When the definition read hit an error it closed the form. Load stops here so that no
        ' further set-up runs on a disposed form.
        If Me.IsDisposed Then Exit Sub                    '画面定義エラーで終了


        'システム情報の内容を取得
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME        'システム情報取得

        gobj日付管理.mint週開始 = gintIni週開始曜日 '初期ファイルレイアウトから取得設定
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日


        ' Replaces the database date and time with the local clock as yyyyMMdd and HHmmss numbers.
        ' Disp_New_Go uses this start date to prefill the period boxes.
        gintSTART_Date = Format(Now(), "yyyyMMdd")
        gintSTART_Time = Format(Now(), "HHmmss")

        ' Builds the three table schemas once per run. Calling these builders a second time on the
        ' same tables would throw, because the columns already exist.
        Call subMainDataTable_Set()                       'データテーブル初期設定
        Call subSyohn_HDataTable_Set()                    'データテーブル初期設定
        gdtbSyohn_H.Clear()                               'データテーブルクリア
        Call subBumon_HDataTable_Set()                    'データテーブル初期設定
        gdtbBumon_H.Clear()                               'データテーブルクリア

    End Sub

    ''-------------------------------------------------------------------------------
    '' <関数名>mFrmMT0223_Shown</関数名>
    '' <機能>起動後処理</機能>
    ''-------------------------------------------------------------------------------
    Private Sub FrmMT0223_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown


        ''-------------------------------------------------------------------------------
        '' フォーム初期設定
        ''-------------------------------------------------------------------------------
        Dim intI As Integer

        ' When Load closed the form because of a definition error, Shown does nothing.
        If Me.IsDisposed Then Exit Sub                    '画面定義エラーで終了済み

        ' The range screen raises these events and the handlers below do the work. They must be
        ' attached before ShowDialog, or key presses and focus changes would go unhandled.
        With gFrmプリント範囲                      'フォームのコントロール項目セット
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            ' After these assignments the screen's array fields refer to the same arrays as the
            ' globals. Changes made on either side are therefore visible to both.
            .mstr画面定義_File = mstr画面定義_File
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            ' The title comes from the Memo1 field of the title record, with trailing spaces
            ' removed. The caption drops both full-width and half-width spaces, so "発 注 検 討 表"
            ' becomes "発注検討表" after the program ID.
            gHeaderTitle = .gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "") 'キャプション

            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" keeps at least one digit, so store 0 is shown as "0" and not as an empty
            ' string.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' Each function key gets an enable flag, a short label, a button caption and colours.
            ' The panel settings are made first and the Fkey overrides follow further down.
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True                        'ファンクション設定
            .CntFP.mcntFPintF_FUNC(1) = True                        'F1ボタンファンクション設定
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the panel's enable flags for keys 1 to 24 into the screen's Fkey array before
            ' the panel is drawn with mode 1.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)


            .mblnChk_Cancel = False


            ' Shows the staff number again, now padded to five digits, replacing the "####0" text
            ' set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Overrides the panel defaults after the panel has been drawn. F3, F13 and F17 become
            ' enabled although their panel flags are False, and F12 stays disabled.
            ' subFkey_Function then applies these flags.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True

            .subFkey_Function()

            ' Sets the processing type from the first command argument before the screen opens.
            Call subCommand_処理()

            ' Presets the first two options of check group 1 as checked. This is done after the
            ' definition arrays are shared and before ShowDialog, so the screen sees them when it
            ' builds its controls.
            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True

            '###view
            .ShowDialog()
            .Dispose()      'Mono: left to the finalizer, the screen lays out its owned dialogs at exit and crashes
            ' Closing the host ends Application.Run, which raises FormClosed and runs the save and
            ' clean-up there.
            Me.Close()
        End With


    End Sub

    Private Sub subCommand_処理()

        ' An empty first argument, including the case with no command line, gives type 0.
        ' Otherwise Val reads the leading number, so "3abc" gives 3 and "abc" gives 0.
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If


    End Sub


#Region "新項目処理"

    ''-------------------------------------------------------------------------------
    '' <関数名>mFrmMT0223</関数名>
    '' <機能>イニシャライズ</機能>
    ''-------------------------------------------------------------------------------
    Public Sub New()
        ' The base constructor and InitializeComponent must run before Load, which reads
        ' ProductVersion and shows message boxes.
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#End Region


#Region "画面定義ＸＭＬ処理"

    ''-------------------------------------------------------------------------------
    '' <関数名>subXml_画面定義_Read</関数名>
    '' <機能>画面定義ＸＭＬファイルの読み込み処理を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subXml_画面定義_Read()
        ' Builds the full path from the program folder on every read, because gstrAPL_PATH is only
        ' known after Load starts.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' An existing file is deserialized. A missing file is replaced by built-in defaults, which
        ' are written to disk and then parsed the same way.
        If File.Exists(mstrXml画面定義_File) Then
            Dim srRead_File As StreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                ' Deserializing and parsing both happen inside the Try. A malformed XML file or a
                ' record with too few fields both end in the Catch.
                mXml画面定義 = serializer.Deserialize(srRead_File)                        '構造体に逆シリアル化する
                srRead_File.Close()

                Call subXml_to_項目Data()
            Catch Ex As Exception
                ' Shows message 90 when it exists, closes the reader and closes the form. Load and
                ' Shown both check IsDisposed so that nothing runs after this.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                srRead_File.Close()

                Me.Close()

            End Try
        Else
            ' Writes the defaults first so the file exists on the next start, then parses the
            ' in-memory defaults.
            Call subXML_NoFile()
            Call subXml_to_項目Data()

        End If
    End Sub

    ''' <summary>
    ''' The Xml名称 record names the columns of the item records: Dummy, Name, Flag, Key, PosX, PosY,
    ''' Inde, Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom, InitTo, NnsMaxByte,
    ''' CopyFlag, Memo1, Memo2. These are indexes 0 to 18 in sub各項目定義変換処理, and the trailing comma
    ''' adds an empty element.
    ''' </summary>
    Private Sub subXML_NoFile()

        '######################################
        '#          タイトル                  #
        '######################################

        mXml画面定義.Xml名称 = "Dummy,Name           ," & _
                             "Flag,Key,PosX,PosY,Inde,Tabs," & _
                             "Home,Order,Note,NoteContents          ," & _
                             "ToTxtFlag,InitFrom,     InitTo       ," & _
                             "NnsMaxByte,CopyFlag," & _
                             "Memo1                                                      ,Meno2             ,"

        ' Only the Home and Memo1 fields of the title record are used later. Memo1 carries the
        ' report title that Shown puts in the caption and header, padded with spaces that are
        ' trimmed there.
        mXml画面定義.Xmlタイトル = "Dummy,           ," & _
                                "0001,000,0000,0000,0000,0000," & _
                                "0999,00000,0000,                      ,000000000,0000000000000,0000000000000," & _
                                "0000000000,00000000,発 注 検 討 表                                        ,                  ,"


        '######################################
        '#          追加項目                  #
        '######################################

        '店舗*(From)
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ," & _
                               "0001,003,0220,0110,0001,0001," & _
                               "0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999," & _
                               "0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

        '基準年月*
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ," & _
                               "0000,000,0220,0160,0000,0000," & _
                               "0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999," & _
                               "0000000008,00000000,年月を設定してください。                                   ,                  ,"

        '基準日付*
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ," & _
                               "0001,001,0220,0160,0002,0001," & _
                               "0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888," & _
                               "0000000010,00000000,基準日付を設定してください。                                   ,                  ,"

        '大分類*
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ," & _
                               "0000,004,0220,0215,0000,0000," & _
                               "0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999," & _
                               "0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"

        '分類*(From)
        mXml画面定義.Xml分類 = "Dummy,分類*:         ," & _
                                "0001,005,0220,0200,0003,0001," & _
                                "0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999," & _
                                "0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"

        '部門*(From)
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ," & _
                               "0001,006,0220,0250,0004,0001," & _
                               "0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999," & _
                               "0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

        '仕入先*
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ," & _
                               "0001,007,0220,0300,0005,0001," & _
                               "0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999," & _
                               "0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"

        'メーカー*
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ," & _
                               "0001,008,0220,0350,0006,0001," & _
                               "0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999," & _
                               "0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"


        '商品*(From)
        mXml画面定義.Xml商品 = "Dummy,商品*:         ," & _
                                "0000,010,0220,0415,0000,0001," & _
                                "0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999," & _
                                "0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"

        '得意先*
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ," & _
                               "0000,012,0220,0554,0000,0000," & _
                               "0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999," & _
                               "0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"


        '担当者*
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　," & _
                               "0000,011,0220,0234,0000,0000," & _
                               "0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999," & _
                               "0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

        'クラス*
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　," & _
                               "0000,009,0220,0498,0000,0000," & _
                               "0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999," & _
                               "0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        '委託
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"


        '対象在庫数
        mXml画面定義.Xmlレポート = "Dummy,対象在庫 : ,0001,015,0220,0400,0007,0001,0999,00001,0000,対象在庫　　          ,000000001,         -100,0000000099999,0000000005,00000000,対象在庫数を設定してください。　０－９９９９  　　       ,                  ,"


        'レジ番号*
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"


        '品番*
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"


        'カラー*
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"

        'サイズ*
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"

        'シーズン*
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        ' Two period records share the date layout with an 8-byte limit. Disp_New_Go prefills the
        ' boxes that follow them with the current month's start and end.
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Check and radio records use a different layout: Dummy, group flag, group name, X, Y,
        ' width and height, then eight groups of flag, X, Y and label. That is elements 0 to 38,
        ' and unused groups are filled with boxN placeholders so that index 38 exists.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,500,590,062," & _
                                    "1,152,024,個別店舗," & _
                                    "1,388,024,店舗合計," & _
                                    "0,588,024,box3    ," & _
                                    "0,788,024,box4    ," & _
                                    "0,588,024,box5    ," & _
                                    "0,588,024,box6            ," & _
                                    "0,588,014,box7,0,588,014,box8,"

        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062," & _
                                    "1,152,024,数量０を印字する," & _
                                    "0,388,024,店舗合計," & _
                                    "0,588,024,box3    ," & _
                                    "0,788,024,box4    ," & _
                                    "0,588,024,box5    ," & _
                                    "0,588,024,box6    ," & _
                                    "0,588,014,box7,0,588,014,box8,"

        ' The leading full-width space lands in element 0, which the parser never reads, so it
        ' does not affect the result.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250," & _
                                    "1,040,030,売上数  ," & _
                                    "1,040,055,売上額  ," & _
                                    "1,040,080,仕入数  ," & _
                                    "1,040,105,仕入額  ," & _
                                    "1,040,130,在庫数　," & _
                                    "1,040,155,在庫額　        ," & _
                                    "1,040,180,粗利益率," & _
                                    "1,040,205,粗利益額,"

        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300," & _
                                     "1,040,040,日 次   ," & _
                                     "1,040,080,週      ," & _
                                     "1,040,120,月　次  ," & _
                                     "1,040,160,４半期  ," & _
                                     "1,040,200,年　次  ," & _
                                     "1,040,240,期間指定        ," & _
                                     "0,588,014,box7,0,588,014,box8,"

        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250," & _
                                    "1,040,030,売上数  ," & _
                                    "1,040,055,売上額  ," & _
                                    "1,040,080,仕入数  ," & _
                                    "1,040,105,仕入額  ," & _
                                    "1,040,130,在庫数　," & _
                                    "1,040,155,在庫額　        ," & _
                                    "1,040,180,粗利益率," & _
                                    "1,040,205,粗利益額,"


        '######################################
        '#          PRINT定義                 #
        '######################################

        mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,店舗名称,順位,商品,メーカー,メーカー名称,商品名称,分類,部門,希望価,実績,4週前,３週前,2週前,１週前,今週,現在庫,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,アイテム区分,,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,売上,粗利,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"


        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ｱｲﾃﾑ,ｱｲﾃﾑ名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        '######################################
        '#          PRINTER                   #
        '######################################

        '------
        'XML 書込.取出
        '------

        mXml画面定義.Xmlプリンター = ""


        ' Overwrites the file (append is False) with the defaults in Shift_JIS and closes it
        ' before parsing. The read path can then open the same file on the next start.
        Dim srWrite_File As StreamWriter = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(srWrite_File, mXml画面定義)

        srWrite_File.Close()

    End Sub


#Region "構造体項目をＧＴＡＦ項目に読み替える"
    ''-------------------------------------------------------------------------------
    '' <関数名>subXml_to_項目Data</関数名>
    '' <機能>構造体項目をＧＴＡＦ項目に読み替える処理を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subXml_to_項目Data()    'プリントパラメータをＣＳＶファイルから読みこみ
        ' The slot number given to each record fixes its meaning elsewhere. For example, slot 1 is
        ' the store, slot 6 the department and slot 16 the part number, which is what
        ' sub集計明細_共通項目作成 and Disp_New_Go read.
        Dim strData() As String    'カンマ""を分解し配列

        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml年月, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml分類, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml部門, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlメーカー, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml得意先, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xmlクラス, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlレポート, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlレジ, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml品番, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xmlカラー, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xmlサイズ, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xml季節, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml年月日２, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml年月日３, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml年月日４, ",")                    'カンマ""を分解し配列
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")                    'カンマ""を分解し配列
        ' Check groups 1 and 2 and radio groups 1 to 3 fill slots starting at 1, so slot 0 of
        ' those arrays is never filled here.
        Call subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")                    'カンマ""を分解し配列
        Call subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")                    'カンマ""を分解し配列
        Call subラジオボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")                    'カンマ""を分解し配列
        Call subラジオボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")                    'カンマ""を分解し配列
        Call subラジオボックス定義変換処理(strData, 3)

        'Print定義
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")                    'カンマ""を分解し配列
        ' The four report header records A to D fill header slots 1 to 4 in order.
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")                    'カンマ""を分解し配列
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")                    'カンマ""を分解し配列
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")                    'カンマ""を分解し配列
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' Copies the printer name even when it is empty, so gstrPrinterNm always matches the
        ' definition.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command項目
        strData = Split(mstrCommand, ",")                    'カンマ""を分解し配列
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub


    ''-------------------------------------------------------------------------------
    '' <関数名>subチェックボックス定義変換処理</関数名>
    '' <機能>チェックボックス定義を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Elements are converted implicitly to the field types. "024" becomes 24, and a flag of
        ' "1" or "0" becomes True or False. Labels are trimmed but the group name is not. A record
        ' shorter than 39 elements throws, and the read path catches it.
        gudtチェックボックス項目Data(intI).mintFlag = strData(1)                      '使用区分
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)                     'チェックボックス名称
        gudtチェックボックス項目Data(intI).mintLocationX = strData(3)                 'Ｘ座標
        gudtチェックボックス項目Data(intI).mintLocationY = strData(4)                 'Ｙ座標
        gudtチェックボックス項目Data(intI).mintSizeWidth = strData(5)                 'Ｘサイズ
        gudtチェックボックス項目Data(intI).mintSizeHeight = strData(6)                'Ｙサイズ

        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = strData(7)                '詳細名称1使用区分
        gudtチェックボックス項目Data(intI).mintchkNm1_X = strData(8)                  '詳細名称1Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = strData(9)                  '詳細名称1Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10).Trim              '詳細名称1名称
        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = strData(11)               '詳細名称2使用区分
        gudtチェックボックス項目Data(intI).mintchkNm2_X = strData(12)                 '詳細名称2Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = strData(13)                 '詳細名称2Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14).Trim              '詳細名称2名称
        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = strData(15)               '詳細名称3使用区分
        gudtチェックボックス項目Data(intI).mintchkNm3_X = strData(16)                 '詳細名称3Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = strData(17)                 '詳細名称3Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18).Trim              '詳細名称3名称
        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = strData(19)               '詳細名称4使用区分
        gudtチェックボックス項目Data(intI).mintchkNm4_X = strData(20)                 '詳細名称4Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = strData(21)                 '詳細名称4Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22).Trim              '詳細名称4名称
        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = strData(23)               '詳細名称5使用区分
        gudtチェックボックス項目Data(intI).mintchkNm5_X = strData(24)                 '詳細名称5Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = strData(25)                 '詳細名称5Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26).Trim              '詳細名称5名称
        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = strData(27)               '詳細名称6使用区分
        gudtチェックボックス項目Data(intI).mintchkNm6_X = strData(28)                 '詳細名称6Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = strData(29)                 '詳細名称6Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30).Trim              '詳細名称6名称
        gudtチェックボックス項目Data(intI).mblnchkNm7Flag = strData(31)               '詳細名称7使用区分
        gudtチェックボックス項目Data(intI).mintchkNm7_X = strData(32)                 '詳細名称7Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm7_Y = strData(33)                 '詳細名称7Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm7 = strData(34).Trim              '詳細名称7名称
        gudtチェックボックス項目Data(intI).mblnchkNm8Flag = strData(35)               '詳細名称8使用区分
        gudtチェックボックス項目Data(intI).mintchkNm8_X = strData(36)                 '詳細名称8Ｘ座標
        gudtチェックボックス項目Data(intI).mintchkNm8_Y = strData(37)                 '詳細名称8Ｙ座標
        gudtチェックボックス項目Data(intI).mstrchkNm8 = strData(38).Trim              '詳細名称8名称

    End Sub

    ''-------------------------------------------------------------------------------
    '' <関数名>subラジオボックス定義変換処理</関数名>
    '' <機能>ラジオボックス定義を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Uses the same 39-element layout and the same field names as the check groups, so one
        ' record format describes both kinds of group.
        gudtラジオボックス項目Data(intI).mintFlag = strData(1)                      '使用区分
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)                     'チェックボックス名称
        gudtラジオボックス項目Data(intI).mintLocationX = strData(3)                 'Ｘ座標
        gudtラジオボックス項目Data(intI).mintLocationY = strData(4)                 'Ｙ座標
        gudtラジオボックス項目Data(intI).mintSizeWidth = strData(5)                 'Ｘサイズ
        gudtラジオボックス項目Data(intI).mintSizeHeight = strData(6)                'Ｙサイズ

        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = strData(7)                '詳細名称1使用区分
        gudtラジオボックス項目Data(intI).mintchkNm1_X = strData(8)                  '詳細名称1Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = strData(9)                  '詳細名称1Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10).Trim              '詳細名称1名称
        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = strData(11)               '詳細名称2使用区分
        gudtラジオボックス項目Data(intI).mintchkNm2_X = strData(12)                 '詳細名称2Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = strData(13)                 '詳細名称2Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14).Trim              '詳細名称2名称
        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = strData(15)               '詳細名称3使用区分
        gudtラジオボックス項目Data(intI).mintchkNm3_X = strData(16)                 '詳細名称3Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = strData(17)                 '詳細名称3Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18).Trim              '詳細名称3名称
        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = strData(19)               '詳細名称4使用区分
        gudtラジオボックス項目Data(intI).mintchkNm4_X = strData(20)                 '詳細名称4Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = strData(21)                 '詳細名称4Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22).Trim              '詳細名称4名称
        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = strData(23)               '詳細名称5使用区分
        gudtラジオボックス項目Data(intI).mintchkNm5_X = strData(24)                 '詳細名称5Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = strData(25)                 '詳細名称5Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26).Trim              '詳細名称5名称
        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = strData(27)               '詳細名称6使用区分
        gudtラジオボックス項目Data(intI).mintchkNm6_X = strData(28)                 '詳細名称6Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = strData(29)                 '詳細名称6Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30).Trim              '詳細名称6名称
        gudtラジオボックス項目Data(intI).mblnchkNm7Flag = strData(31)               '詳細名称7使用区分
        gudtラジオボックス項目Data(intI).mintchkNm7_X = strData(32)                 '詳細名称7Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm7_Y = strData(33)                 '詳細名称7Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm7 = strData(34).Trim              '詳細名称7名称
        gudtラジオボックス項目Data(intI).mblnchkNm8Flag = strData(35)               '詳細名称8使用区分
        gudtラジオボックス項目Data(intI).mintchkNm8_X = strData(36)                 '詳細名称8Ｘ座標
        gudtラジオボックス項目Data(intI).mintchkNm8_Y = strData(37)                 '詳細名称8Ｙ座標
        gudtラジオボックス項目Data(intI).mstrchkNm8 = strData(38).Trim              '詳細名称8名称

    End Sub


    ''-------------------------------------------------------------------------------
    '' <関数名>sub各項目定義変換処理</関数名>
    '' <機能>各テキストボックス、ラベルの項目定義を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Maps record columns 1 to 18 to the item fields. Numeric text such as "0003" converts to
        ' 3. The Name field keeps its padding, while InitTo in slot 16 is trimmed.
        gudt項目Data(intI).mstrName = strData(1)                    '項目名称
        gudt項目Data(intI).mintFlag = strData(2)                    '使用区分
        gudt項目Data(intI).mintKey = strData(3)                     'KEY
        gudt項目Data(intI).mintPosX = strData(4)                    'Ｘ座標
        gudt項目Data(intI).mintPosY = strData(5)                    'Ｙ座標
        gudt項目Data(intI).mintIndex = strData(6)                   'インデックス
        gudt項目Data(intI).mintTabStop = strData(7)                 'タブストップ
        gudt項目Data(intI).mintHome = strData(8)                    'ホーム
        gudt項目Data(intI).mintOrder = strData(9)                   'オーダー
        gudt項目Data(intI).mintNoteFlag = strData(10)               '備考使用区分
        gudt項目Data(intI).mstrNoteContents = strData(11)           '備考内容
        ' The To box is honoured only for items with Flag 1. Items with Flag 0, 10 or 11 get
        ' ToTxtFlag 0, so any condition built for them uses a single value.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = strData(12)          'エンドテキスト使用区分
        Else
            gudt項目Data(intI).mintToTxtFlag = 0                    'エンドテキスト使用区分
        End If
        ' Slot 16 holds text ranges such as blank to "zzzzzzzzzzzzzzz", which cannot go into the
        ' Long fields, so it is kept in the string fields.
        If intI = 16 Then
            gudt項目Data(intI).mstrInitFrom = strData(13)           '初期表示内容(FROM)
            gudt項目Data(intI).mstrInitTo = strData(14).Trim        '初期表示内容(TO)
        Else
            gudt項目Data(intI).mlngInitFrom = strData(13)           '初期表示内容(FROM)
            gudt項目Data(intI).mlngInitTo = strData(14)             '初期表示内容(TO)
        End If
        gudt項目Data(intI).mintNnsMaxByte = strData(15)             'NNS制限文字数
        gudt項目Data(intI).mintCopyFlag = strData(16)               'COPYするか？
        gudt項目Data(intI).mstrMemo1 = strData(17)                  'メモ１
        gudt項目Data(intI).mstrMemo2 = strData(18)                  'メモ２

    End Sub


    ''-------------------------------------------------------------------------------
    '' <関数名>subＣｏｍｍａｎｄ項目定義変換処理</関数名>
    '' <機能>Command項目の定義を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' Copies up to the first five arguments into command slots 1 to 5. Further arguments are
        ' ignored, and with fewer arguments the remaining slots keep their earlier values. For
        ' example, "2,abc" fills slot 1 with "2" and slot 2 with "abc".
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0

                    gudtCommandData(1).mstrCommand = strData(0)

                Case 1

                    gudtCommandData(2).mstrCommand = strData(1)

                Case 2

                    gudtCommandData(3).mstrCommand = strData(2)

                Case 3

                    gudtCommandData(4).mstrCommand = strData(3)

                Case 4

                    gudtCommandData(5).mstrCommand = strData(4)

            End Select

        Next

    End Sub

    ''-------------------------------------------------------------------------------
    '' <関数名>sub帳票ヘッダー項目定義変換処理</関数名>
    '' <機能>各帳票ヘッダーの項目定義を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Stores names 1 to 30 of one header record as they are, without trimming, so spacing
        ' inside a name reaches the CSV title unchanged.
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub


#End Region
#End Region


#Region "各コントロールイベント"

#Region "テキストボックス専用処理"

    ''' <summary>
    ''' Raised by the screen on text input with an item id. No item needs any work here.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub
#End Region

#Region "フォーム専用処理"

    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            ' Lets the stock From box take minus values down to -9999, which the default InitFrom
            ' of -100 needs.
            .txtレポートFrom.NnsMinValue = -9999
            .txtレポートFrom.Nnsﾏｲﾅｽ = True
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            ' Focus goes to the store From box when the screen is first shown. Disp_New_Go may
            ' move it again later.
            .txt店舗From.Focus()
        End With

    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()
        ' Uses the start date as both ends so that the date manager returns the month that
        ' contains it. Formatting "0000/00/00" puts slashes into the eight-digit yyyyMMdd number
        ' after the fourth and sixth digits.
        With gobj日付管理
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            Call .Fnc日付範囲取得()
            Call .Fnc年月範囲取得()
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With

        With gFrmプリント範囲

            ' A store setting of 99999 lets the user pick stores. The store From box gets focus
            ' when the store item has Flag 1. Otherwise focus goes to the period box and the store
            ' free-selection screen opens. Any other setting means one fixed store, so focus goes
            ' to the base date.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    Call .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If

        End With
    End Sub

    ''' <summary>
    ''' Raised when item text changes. No item has change logic here.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 1


                Case Else

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Called while the screen may be closing, so a missing screen is ignored.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            ' While the cancel flag is set, one focus-loss check is skipped. The flag is then
            ' always reset, so only that one loss is skipped.
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case 1

                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub

    ''' <summary>
    ''' Radio group 1 change. No option needs work here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e

            Case 1


            Case 2

            Case 3


            Case 4

            Case 5

        End Select


    End Sub

    ''' <summary>
    ''' Radio group 2 change. No option needs work here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e

            Case 1


            Case 2

            Case 3


            Case 4

            Case 5

        End Select


    End Sub

    ''' <summary>
    ''' Radio group 3 change. No option needs work here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e

            Case 1


            Case 2

            Case 3


            Case 4

            Case 5

        End Select


    End Sub

    ''' <summary>
    ''' Check group 1 change. The chosen options are read only when output runs, in fnc実行条件チェック.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e

            Case 1


            Case 2

            Case 3


            Case 4

            Case 5

        End Select


    End Sub

    ''' <summary>
    ''' Check group 2 change. No option needs work here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e

            Case 1


            Case 2

            Case 3


            Case 4

            Case 5

        End Select


    End Sub

#End Region


#Region "項目別処理"
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' Acts only when focus moves to a different item. For item 105 it opens the season
        ' free-selection screen once; the flag set afterwards keeps later focus from reopening it.
        If mintBakGot_e <> e Then
            mintBakGot_e = e

            With gFrmプリント範囲

                Select Case e

                    Case 105

                        If mblnkisetFree_Get = False Then
                            Call .Sub季節自由選択()
                        End If
                        mblnkisetFree_Get = True

                End Select
            End With
        End If

    End Sub

#Region "発注検討表ＣＳＶ書出処理"
    'CSVファイル書き込み処理
    Private Sub subＣＳＶ書出処理()
        ' Shows message 26 first, sets the dialog title, the folder and the file name (title
        ' without spaces + "_" + program ID + ".csv"), then runs the common write dialog. The
        ' status it leaves decides which branch runs below.
        Dim intRTN As Integer

        '初期処理


        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              'ファイル書き込み中...
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        'ファイル書き込み処理 
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' A setting of 1 starts in the last folder used. Any other value starts in the configured
        ' CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        intRTN = gobjCommDB.mintCSV_Write_Status


        If intRTN = 0 Then                         '0:成功 

            With gobjCommDB
                If .FncGET_MSG(26, 26) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              'ファイル書き込み中...
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' The head and the items are written in sequence, and the item rows run only when the
            ' head succeeded. The chosen folder is remembered only after both succeed, and
            ' FormClosed passes that folder on.
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              '書き込み完了
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                    'CSV保存Path書き込み
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                End If
            End If

        ElseIf intRTN = 1 Then                    '1:ファイルを使用中のためはき込みエラー

            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              'ファイルがオープンされています。
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        ElseIf intRTN = 2 Then                    '2:キャンセル
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              'ファイル書込をキャンセルしました。
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        Else                                      '3:その他エラー（ファイル書込み失敗）
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              'ファイル書込み失敗
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        End If

    End Sub

    ''' <summary>
    ''' The first line is the report title with spaces removed, followed by the program ID in
    ''' brackets and a line break. It is written with the flag False, while the title and data lines
    ''' pass True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strMSG_Head As String
        strMSG_Head = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & ControlChars.CrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strMSG_Head) = True Then      '(1)見出し印字
            If fncCSV_Write_Title() = True Then                       '(2)抽出条件、(3)項目タイトル印字
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False                                               '失敗
            End If
        Else                                                                                            '失敗
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function

    ''' <summary>
    ''' Column titles come from header record A in the order 1–10, then 18, then 11–17. That matches
    ''' the data columns, where YEAR follows UKIN. With the default names, name 18 is empty, so the
    ''' year column has a blank title.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strMSG As String = ""
        Dim intI As Integer

        'タイトル1行目項目
        '-------------------------------------------
        intI = 1
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 & ","

        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 & ","
        strMSG = strMSG & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMSG) = True Then  '行頭＠印なし
            fncCSV_Write_Title = True              '成功
        Else                                      '失敗
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If

    End Function

    ''' <summary>
    ''' Writes one line per row of gdtbMain in its current sorted order. With no rows the loop does
    ''' not run, the result is True and the progress maximum becomes -1.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        'CSV用項目の編集
        Dim strMSG As String
        Dim iRTN As Boolean

        Dim intCnt As Integer
        Dim drow As DataRow
        Dim intMax As Integer

        intMax = gdtbMain.Rows.Count

        With gFrmプリント範囲
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMax - 1                         'プログレスバー最大セット
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0                                  'プログレスバー値セット

            iRTN = True
            For intCnt = 0 To intMax - 1

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCnt                        'プログレスバー値セット
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)                                 'プログレス表示

                drow = gdtbMain.Rows(intCnt)

                strMSG = ""
                ' Each line has 18 fields, each followed by a comma: store, store name, rank,
                ' product, maker, maker name, NAME, BUNRI, BUMON, UKIN, YEAR, SYUUT, SYUU4 down to
                ' SYUU0, and ZAIKO. CInt rounds the decimal columns, so 2.5 becomes 2, and "#0"
                ' writes zero as "0".
                strMSG = strMSG & Format(CInt(drow.Item("TENPO")), "#0") & ","

                ' The total rows use store 99999, which has no store record, so they get the fixed
                ' total label in place of a looked-up name.
                If CInt(drow.Item("TENPO")) = 99999 Then
                    strMSG = strMSG & "店舗合計" & ","
                Else
                    strMSG = strMSG & fncTenpo_Nm_Get(CInt(drow.Item("TENPO"))) & ","
                End If

                strMSG = strMSG & Format(CInt(drow.Item("ORDER")), "#0") & ","

                '--
                strMSG = strMSG & Format(CLng(drow.Item("SYOHN")), "#0") & ","
                ' The product lookup receives the row before its NAME, BUNRI, BUMON and UKIN
                ' values are read into the line.
                Call gSubSyohn_Get(CInt(drow.Item("TENPO")), CLng(drow.Item("SYOHN")), drow)

                strMSG = strMSG & Format(CInt(drow.Item("MAKER")), "#0") & ","
                strMSG = strMSG & fncMaker_Nm_Get(CInt(drow.Item("MAKER"))) & ","
                strMSG = strMSG & CStr(drow.Item("NAME")) & ","

                strMSG = strMSG & Format(CInt(drow.Item("BUNRI")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("BUMON")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("UKIN")), "#0") & ","

                strMSG = strMSG & Format(CInt(drow.Item("YEAR")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUUT")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUU4")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUU3")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUU2")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUU1")), "#0") & ","
                strMSG = strMSG & Format(CInt(drow.Item("SYUU0")), "#0") & ","

                strMSG = strMSG & Format(CInt(drow.Item("ZAIKO")), "#0") & ","

                ' On a failed write the loop jumps past the assignment, so the function returns
                ' the Boolean default False and the rest of the rows are not written.
                If FncCSV_Write(strMSG) = False Then
                    iRTN = False
                    GoTo Err_End
                End If

            Next

            fncCSV_Write_Item = iRTN
        End With
        Exit Function

Err_End:

    End Function

    ''' <summary>
    ''' Returns True unless the common writer fails. On failure it shows message 20 when that
    ''' message exists.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        FncCSV_Write = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then  '行頭＠印なし
            '成功
            Exit Function
        Else                                                                  '失敗
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
        End If

    End Function


#End Region

    ''' <summary>
    ''' Merges the current output of the aggregation form into gdtbMain. Rows with product 0 are
    ''' always skipped. Types 0 and 10 to 15 choose the target columns in subMain_Update; any other
    ''' type merges nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim intRow_Cnt As Integer
        Dim intCNT As Integer

        Dim dROW As System.Data.DataRow

        With gFrm集計明細               '在庫調整検証表(フォームハンドル)
            Select Case intType

                Case 10 '今週

                    ' With a week filter active, only rows whose URIALL_KOSU lies in the inclusive
                    ' range are merged. With 70 to 90, a row of 85 is merged and a row of 95 is
                    ' not. FncTANAKAN_SUB_Syori then runs on gdtbMain.
                    If gblnNowWeek = True Then
                        intRow_Cnt = .gudtOutTable_1.Rows.Count - 1
                        For intCNT = 0 To intRow_Cnt
                            dROW = .gudtOutTable_1.Rows(intCNT)

                            If CLng(dROW.Item("GSYOHN")) = 0 Then
                            Else
                                If CDec(dROW.Item("URIALL_KOSU")) >= gintNowWeek_S _
                                    AndAlso CDec(dROW.Item("URIALL_KOSU")) <= gintNowWeek_E Then
                                    Call subRowData_Syori(intType, .gudtOutTable_1.Rows(intCNT))
                                End If
                            End If

                        Next
                        Call FncTANAKAN_SUB_Syori()
                    Else
                        intRow_Cnt = .gudtOutTable_1.Rows.Count - 1
                        For intCNT = 0 To intRow_Cnt
                            dROW = .gudtOutTable_1.Rows(intCNT)

                            If CLng(dROW.Item("GSYOHN")) = 0 Then
                            Else
                                Call subRowData_Syori(intType, .gudtOutTable_1.Rows(intCNT))
                            End If

                        Next

                    End If

                Case 0, 11, 12, 13, 14, 15          'データ変換処理

                    intRow_Cnt = .gudtOutTable_1.Rows.Count - 1
                    For intCNT = 0 To intRow_Cnt
                        dROW = .gudtOutTable_1.Rows(intCNT)

                        If CLng(dROW.Item("GSYOHN")) = 0 Then
                        Else
                            Call subRowData_Syori(intType, .gudtOutTable_1.Rows(intCNT))
                        End If

                    Next

            End Select

        End With

    End Sub


    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)           '実績データ表示用データ編集
        Dim FindKey(1) As Object
        Dim dROW_Find As DataRow


        ' A source row can feed two rows: its own store row when the per-store option is checked,
        ' and the 99999 total row when the total option is checked. If neither option is checked
        ' nothing is merged, and the run ends in the no-data message.
        If gblnItemTenpo = True Then
            gItemData.intTenpo = CInt(dROW.Item("GTENPO"))                      '店番
            gItemData.lngJan = CLng(dROW.Item("GSYOHN"))                        '商品
            FindKey(0) = gItemData.intTenpo                                     '項目１
            FindKey(1) = gItemData.lngJan                                       '項目２
            ' Find works on the TENPO and SYOHN primary key, so the key values must be given in
            ' that order. For example, store 12 with quantity 3 adds 3 to row (12, product) and 3
            ' to row (99999, product).
            dROW_Find = gdtbMain.Rows.Find(FindKey)
            If dROW_Find Is Nothing Then
                Call subMain_Insert(intType, dROW)
            Else
                Call subMain_Update(intType, dROW_Find, dROW)
            End If
        End If
        If gblnAllTenpo = True Then
            gItemData.intTenpo = 99999                                          '店番
            gItemData.lngJan = CLng(dROW.Item("GSYOHN"))                        '商品
            FindKey(0) = gItemData.intTenpo                                     '項目１
            FindKey(1) = gItemData.lngJan                                       '項目２
            dROW_Find = gdtbMain.Rows.Find(FindKey)
            If dROW_Find Is Nothing Then
                Call subMain_Insert(intType, dROW)
            Else
                Call subMain_Update(intType, dROW_Find, dROW)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Copies the key and the descriptive fields from whatever gItemData holds at that moment. It
    ''' applies the first quantity before adding the row, so a new row already includes it.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal dRow As DataRow)
        Dim wk_dataRow As DataRow

        '------------
        '新規追加
        '------------

        wk_dataRow = gdtbMain.NewRow()

        wk_dataRow.Item("TENPO") = gItemData.intTenpo
        wk_dataRow.Item("SYOHN") = gItemData.lngJan

        wk_dataRow.Item("NAME") = gItemData.strName
        wk_dataRow.Item("BUMON") = gItemData.intBumon
        wk_dataRow.Item("MAKER") = gItemData.intMaker
        wk_dataRow.Item("SIIRE") = gItemData.intSiire
        wk_dataRow.Item("UKIN") = gItemData.intTeika
        wk_dataRow.Item("BUNRI") = gItemData.intBunri

        ' The update runs on the detached new row. That works because NewRow fills every numeric
        ' column with its default of 0, so CDec never sees DBNull.
        Call subMain_Update(intType, wk_dataRow, dRow)
        Call gdtbMain.Rows.Add(wk_dataRow)
    End Sub

    ''' <summary>
    ''' Adds one source quantity to the column chosen by the pass type. Type 0 adds TOT1_KOSU to
    ''' ZAIKO. Types 10 to 14 add URIALL_KOSU to SYUU0 to SYUU4 and to SYUUT. Type 15 adds it to
    ''' YEAR only.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow, ByVal dRow As DataRow)

        Dim dSuu_Zaiko As Decimal

        Dim dSuu_Uriage_T As Decimal
        Dim dSuu_Uriage_0 As Decimal
        Dim dSuu_Uriage_1 As Decimal
        Dim dSuu_Uriage_2 As Decimal
        Dim dSuu_Uriage_3 As Decimal
        Dim dSuu_Uriage_4 As Decimal


        '############################
        '# 情報 売上
        '############################

        Select Case intType

            Case 0


                dSuu_Zaiko = CDec(rowFind.Item("ZAIKO"))

                dSuu_Zaiko = Decimal.Add(dSuu_Zaiko, CDec(dRow.Item("TOT1_KOSU")))

                rowFind.Item("ZAIKO") = dSuu_Zaiko

            Case 10 '今週

                ' SYUUT collects all five weekly passes and leaves out the year. For example,
                ' weekly quantities 5, 3, 0, 2 and 1 give SYUUT 11.
                dSuu_Uriage_0 = CDec(rowFind.Item("SYUU0"))
                dSuu_Uriage_0 = Decimal.Add(dSuu_Uriage_0, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUU0") = dSuu_Uriage_0

                dSuu_Uriage_T = CDec(rowFind.Item("SYUUT"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUUT") = dSuu_Uriage_T

            Case 11 '１週前

                dSuu_Uriage_1 = CDec(rowFind.Item("SYUU1"))
                dSuu_Uriage_1 = Decimal.Add(dSuu_Uriage_1, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUU1") = dSuu_Uriage_1

                dSuu_Uriage_T = CDec(rowFind.Item("SYUUT"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUUT") = dSuu_Uriage_T

            Case 12 '２週前

                dSuu_Uriage_2 = CDec(rowFind.Item("SYUU2"))
                dSuu_Uriage_2 = Decimal.Add(dSuu_Uriage_2, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUU2") = dSuu_Uriage_2

                dSuu_Uriage_T = CDec(rowFind.Item("SYUUT"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUUT") = dSuu_Uriage_T

            Case 13 '３週前

                dSuu_Uriage_3 = CDec(rowFind.Item("SYUU3"))
                dSuu_Uriage_3 = Decimal.Add(dSuu_Uriage_3, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUU3") = dSuu_Uriage_3

                dSuu_Uriage_T = CDec(rowFind.Item("SYUUT"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUUT") = dSuu_Uriage_T


            Case 14 '４週前

                dSuu_Uriage_4 = CDec(rowFind.Item("SYUU4"))
                dSuu_Uriage_4 = Decimal.Add(dSuu_Uriage_4, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUU4") = dSuu_Uriage_4

                dSuu_Uriage_T = CDec(rowFind.Item("SYUUT"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("SYUUT") = dSuu_Uriage_T

            Case 15 '昨年

                dSuu_Uriage_T = CDec(rowFind.Item("YEAR"))
                dSuu_Uriage_T = Decimal.Add(dSuu_Uriage_T, CDec(dRow.Item("URIALL_KOSU")))
                rowFind.Item("YEAR") = dSuu_Uriage_T

        End Select

    End Sub

    ''' <summary>
    ''' Keeps rows whose ZAIKO lies in the inclusive stock range taken from the screen. With -100 to
    ''' 99999, a row with -150 is removed and a row with -100 stays.
    ''' </summary>
    Private Sub Sub在庫範囲_Check()
        '規定外範囲のデータを削除
        Dim intI As Integer
        Dim dROW As DataRow
        Dim Dec在庫数 As Decimal

        ' Walks backwards because Remove shifts later rows down. A forward loop would skip the row
        ' that follows each removal.
        For intI = gdtbMain.Rows.Count - 1 To 0 Step -1

            dROW = gdtbMain.Rows(intI)
            Dec在庫数 = CDec(dROW.Item("ZAIKO"))

            If Dec在庫数 >= gintZaiko_Min _
               And Dec在庫数 <= gintZaiko_Max Then
            Else
                gdtbMain.Rows.Remove(dROW)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Expects gdtbMain to be sorted by store and then by SYUUT descending. The rank restarts at 1
    ''' whenever the store changes, so stores 3, 3, 3, 99999 get ranks 1, 2, 3, 1. Equal totals get
    ''' consecutive ranks.
    ''' </summary>
    Private Sub Sub売上順位_check()
        '店舗毎の売上順位を設定
        Dim intI As Integer
        Dim dROW As DataRow
        Dim intTenpo_Bak As Integer
        Dim intTenpo As Integer

        Dim intOrder As Integer

        intTenpo_Bak = 0
        intOrder = 0

        For intI = 0 To gdtbMain.Rows.Count - 1

            dROW = gdtbMain.Rows(intI)
            intTenpo = CInt(dROW.Item("TENPO"))

            If intTenpo <> intTenpo_Bak Then
                intOrder = 1
            End If
            dROW.Item("ORDER") = intOrder

            intOrder = intOrder + 1
            intTenpo_Bak = intTenpo

        Next


    End Sub
    ''' <summary>
    ''' Hands gdtbMain to the helper class with the company, store and terminal. It runs only after
    ''' the current-week pass, when gdtbMain holds only that week's rows. The result is False when
    ''' the helper reports failure.
    ''' </summary>
    Private Function FncTANAKAN_SUB_Syori() As Boolean
        FncTANAKAN_SUB_Syori = True

        Dim clsTANA As New clsTANAKAN_SUB.mclsTANAKAN_SUB
        With clsTANA
            .mintKAISYA = gintIni会社    '会社
            .mintTENPO = gintIni店舗     '店舗
            .mintTNMTNO = gintIni端末     '端末No

            If .FncTANAKAN_SET_MT0223_Go(gdtbMain) = True Then
            Else
                FncTANAKAN_SUB_Syori = False
            End If

        End With


        clsTANA = Nothing
    End Function

    ''' <summary>
    ''' Sends every row of the final attribute pass to the product and department caches.
    ''' </summary>
    Private Sub SubSyohn_To_Syohn_H()
        Dim dROW As DataRow
        Dim intCNT As Integer

        With gFrm集計明細               '在庫調整検証表(フォームハンドル)
            For intCNT = 0 To .gudtOutTable_1.Rows.Count - 1
                dROW = .gudtOutTable_1.Rows(intCNT)
                SubSyohn_To_Syohn_H_Sub(dROW)
            Next
        End With

    End Sub

    Private Sub SubSyohn_To_Syohn_H_Sub(ByVal dRow As DataRow)
        Dim FindKey(1) As Object
        Dim dROW_Find As DataRow
        Dim FindKey_bumon(0) As Object
        Dim dROW_Bumon As DataRow   '対象データ行

        ' Reads the TENPOJAN_ columns into the shared gItemData fields as named. The store row and
        ' the 99999 total row below are filled from the same values.
        gItemData.intTenpo = CInt(dRow.Item("GTENPO"))                      '店番
        gItemData.lngJan = CLng(dRow.Item("GSYOHN"))                        '商品
        gItemData.intBumon = CInt(dRow.Item("TENPOJAN_KOSU"))              'TENPOJAN_KOSU
        gItemData.intMaker = CInt(dRow.Item("TENPOJAN_COUNT"))             'TENPOJAN_COUNT
        gItemData.strName = CStr(dRow.Item("TENPOJAN_NAME"))               'TENPOJAN_NAME
        gItemData.intTeika = CInt(dRow.Item("TENPOJAN_DKEIN"))             'TENPOJAN_DKEIN
        gItemData.intSiire = CInt(dRow.Item("TENPOJAN_RITU"))              'TENPOJAN_RITU


        ' Department lookups are cached in gdtbBumon_H, so each department is queried at most once
        ' when the lookup succeeds. A failed lookup adds no cache row, so the next row with that
        ' department queries again.
        FindKey_bumon(0) = gItemData.intBumon                           '項目１
        dROW_Bumon = gdtbBumon_H.Rows.Find(FindKey_bumon)
        If dROW_Bumon Is Nothing Then
            With gobjBumon
                Call .sub部門_Clear_All()
                .mudtBUMON(0).mintKAISYA = gintIni会社
                .mudtBUMON(0).mintCD = gItemData.intBumon
                If .fnc部門_get = True Then
                    gItemData.intBunri = .mudtBUMON(0).mintGRUP                         '分類

                    dROW_Bumon = gdtbBumon_H.NewRow()
                    dROW_Bumon.Item("BUMON") = gItemData.intBumon                          '部門
                    dROW_Bumon.Item("BUNRI") = .mudtBUMON(0).mintGRUP                      '分類

                    Call gdtbBumon_H.Rows.Add(dROW_Bumon)
                End If

            End With
        Else
            gItemData.intBunri = CInt(dROW_Bumon.Item("BUNRI"))                        '分類
        End If

        FindKey(0) = gItemData.intTenpo                                     '項目１1
        FindKey(1) = gItemData.lngJan                                       '項目１2
        ' Adds the store row only when the store and product pair is not yet cached. An existing
        ' row is not updated, so the first values seen for a pair are kept.
        dROW_Find = gdtbSyohn_H.Rows.Find(FindKey)
        If dROW_Find Is Nothing Then
            '新規追加

            dROW_Find = gdtbSyohn_H.NewRow()

            dROW_Find.Item("TENPO") = gItemData.intTenpo                        '目的店舗
            dROW_Find.Item("SYOHN") = gItemData.lngJan                          'ＪＡＮ

            dROW_Find.Item("NAME") = gItemData.strName                          'TENPOJAN_NAME
            dROW_Find.Item("BUMON") = gItemData.intBumon                        'TENPOJAN_KOSU
            dROW_Find.Item("MAKER") = gItemData.intMaker                        'TENPOJAN_COUNT
            dROW_Find.Item("SIIRE") = gItemData.intSiire                        'TENPOJAN_RITU
            dROW_Find.Item("TEIKA") = gItemData.intTeika                        'TENPOJAN_DKEIN

            dROW_Find.Item("BUNRI") = gItemData.intBunri                        '分類

            Call gdtbSyohn_H.Rows.Add(dROW_Find)
        End If

        ' Repeats the insert for the 99999 total key. gItemData.intTenpo is left at 99999 after
        ' this method returns.
        gItemData.intTenpo = 99999                                          '店番1
        FindKey(0) = gItemData.intTenpo                                     '項目１1
        FindKey(1) = gItemData.lngJan                                       '項目１2
        dROW_Find = gdtbSyohn_H.Rows.Find(FindKey)
        If dROW_Find Is Nothing Then
            '新規追加

            dROW_Find = gdtbSyohn_H.NewRow()

            dROW_Find.Item("TENPO") = gItemData.intTenpo                        '目的店舗
            dROW_Find.Item("SYOHN") = gItemData.lngJan                          'ＪＡＮ

            dROW_Find.Item("NAME") = gItemData.strName                          'TENPOJAN_NAME
            dROW_Find.Item("BUMON") = gItemData.intBumon                        'TENPOJAN_KOSU
            dROW_Find.Item("MAKER") = gItemData.intMaker                        'TENPOJAN_COUNT
            dROW_Find.Item("SIIRE") = gItemData.intSiire                        'TENPOJAN_RITU
            dROW_Find.Item("TEIKA") = gItemData.intTeika                        'TENPOJAN_DKEIN

            dROW_Find.Item("BUNRI") = gItemData.intBunri                        '分類

            Call gdtbSyohn_H.Rows.Add(dROW_Find)
        End If

    End Sub

#End Region

    ''-------------------------------------------------------------------------------
    '' <関数名>subMainDataTable_Set</関数名>
    '' <機能>データテーブルの設定処理を行う</機能>
    ''-------------------------------------------------------------------------------
    Private Sub subMainDataTable_Set()
        ' The two-column primary key on TENPO and SYOHN is what Rows.Find in subRowData_Syori
        ' needs. Every numeric default is 0, so new rows add up with CDec without DBNull checks.
        ' Clear removes rows only and keeps the schema.
        Dim pk_dataColumn(1) As System.Data.DataColumn              'データカラムのキー情報

        gdtbMain.Clear()

        pk_dataColumn(0) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))      '店舗
        gdtbMain.Columns("TENPO").DefaultValue = 0                                                  '店舗初期値0
        pk_dataColumn(1) = gdtbMain.Columns.Add("SYOHN", GetType(System.Int64))      '商品JAN
        gdtbMain.Columns("SYOHN").DefaultValue = 0                                                  '商品初期値0
        gdtbMain.PrimaryKey = pk_dataColumn                            '主キー


        gdtbMain.Columns.Add("NAME", GetType(System.String))
        gdtbMain.Columns("NAME").DefaultValue = ""
        gdtbMain.Columns.Add("ORDER", GetType(System.Int32))
        gdtbMain.Columns("ORDER").DefaultValue = 0

        gdtbMain.Columns.Add("BUNRI", GetType(System.Int32))
        gdtbMain.Columns("BUNRI").DefaultValue = 0
        gdtbMain.Columns.Add("BUMON", GetType(System.Int32))
        gdtbMain.Columns("BUMON").DefaultValue = 0
        gdtbMain.Columns.Add("SIIRE", GetType(System.Int32))
        gdtbMain.Columns("SIIRE").DefaultValue = 0
        gdtbMain.Columns.Add("MAKER", GetType(System.Int32))
        gdtbMain.Columns("MAKER").DefaultValue = 0

        gdtbMain.Columns.Add("UKIN", GetType(System.Int32))
        gdtbMain.Columns("UKIN").DefaultValue = 0
        gdtbMain.Columns.Add("ZAIKO", GetType(System.Decimal))
        gdtbMain.Columns("ZAIKO").DefaultValue = 0

        gdtbMain.Columns.Add("SYUU0", GetType(System.Decimal))
        gdtbMain.Columns("SYUU0").DefaultValue = 0
        gdtbMain.Columns.Add("SYUU1", GetType(System.Decimal))
        gdtbMain.Columns("SYUU1").DefaultValue = 0
        gdtbMain.Columns.Add("SYUU2", GetType(System.Decimal))
        gdtbMain.Columns("SYUU2").DefaultValue = 0
        gdtbMain.Columns.Add("SYUU3", GetType(System.Decimal))
        gdtbMain.Columns("SYUU3").DefaultValue = 0
        gdtbMain.Columns.Add("SYUU4", GetType(System.Decimal))
        gdtbMain.Columns("SYUU4").DefaultValue = 0

        gdtbMain.Columns.Add("SYUUT", GetType(System.Decimal))
        gdtbMain.Columns("SYUUT").DefaultValue = 0
        gdtbMain.Columns.Add("YEAR", GetType(System.Decimal))
        gdtbMain.Columns("YEAR").DefaultValue = 0


    End Sub

    ''' <summary>
    ''' Product cache keyed like gdtbMain, store plus product, so the store row and the 99999 total
    ''' row of the same product are separate entries.
    ''' </summary>
    Private Sub subSyohn_HDataTable_Set()
        Dim pkColumn(1) As System.Data.DataColumn              'データカラムのキー情報

        gdtbSyohn_H.Clear()

        pkColumn(0) = gdtbSyohn_H.Columns.Add("TENPO", GetType(System.Int32))      '店舗
        gdtbSyohn_H.Columns("TENPO").DefaultValue = 0                                                  '店舗初期値0
        pkColumn(1) = gdtbSyohn_H.Columns.Add("SYOHN", GetType(System.Int64))      '商品JAN
        gdtbSyohn_H.Columns("SYOHN").DefaultValue = 0                                                  '商品初期値0
        gdtbSyohn_H.PrimaryKey = pkColumn                            '主キー
        gdtbSyohn_H.Columns.Add("NAME", GetType(System.String))
        gdtbSyohn_H.Columns("NAME").DefaultValue = ""

        gdtbSyohn_H.Columns.Add("BUMON", GetType(System.Int32))
        gdtbSyohn_H.Columns("BUMON").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("MAKER", GetType(System.Int32))
        gdtbSyohn_H.Columns("MAKER").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("SIIRE", GetType(System.Int32))
        gdtbSyohn_H.Columns("SIIRE").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("TEIKA", GetType(System.Int32))
        gdtbSyohn_H.Columns("TEIKA").DefaultValue = 0
        gdtbSyohn_H.Columns.Add("BUNRI", GetType(System.Int32))
        gdtbSyohn_H.Columns("BUNRI").DefaultValue = 0


    End Sub

    ''' <summary>
    ''' Department-to-group cache keyed by department only, filled as departments are first met in
    ''' SubSyohn_To_Syohn_H_Sub.
    ''' </summary>
    Private Sub subBumon_HDataTable_Set()
        Dim pkColumn(0) As System.Data.DataColumn              'データカラムのキー情報

        gdtbBumon_H.Clear()

        pkColumn(0) = gdtbBumon_H.Columns.Add("BUMON", GetType(System.Int32))      '部門
        gdtbBumon_H.Columns("BUMON").DefaultValue = 0                                                  '部門初期値0
        gdtbBumon_H.PrimaryKey = pkColumn                            '主キー
        gdtbBumon_H.Columns.Add("BUNRI", GetType(System.Int32))
        gdtbBumon_H.Columns("BUNRI").DefaultValue = 0

    End Sub

#End Region


    ''' <summary>
    ''' Dispatches function-key actions from the range screen: 17 settings, 1 exit, 5 preview, 6
    ''' direct print, 7 PDF, 8 CSV. The progress bar and the status line are reset before any
    ''' action. A print form object is created on each call.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim frmプリント As New mFrmRptPrint                'プリント画面
        Dim intChk As Integer

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20    'プログレスバー最大セット
            .CntFP.mcntFPintPbar(1) = 0     'プログレスバー値セット
            .CntFP.cntsubFP_Disp(6)         'プログレス表示

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                Case 17
                    Dim frmKEY As FrmMT0223_設定 = New FrmMT0223_設定
                    frmKEY.ShowDialog()
                    frmKEY = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1
                    ' The staff number from the dialog is copied back before closing, so
                    ' FormClosed saves it. Shown closes this form once the screen is closed.
                    glngIni担当者 = .glngIni担当者
                    .Close()

                Case 5 'プレビュー


                    ' Each output runs the condition check first and then the data fetch, and
                    ' stops silently when either returns False. gintPrintType is set just before
                    ' the print form opens.
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            gintPrintType = 1                   '1:通常分析表
                            frmプリント.ShowDialog()
                            frmプリント = Nothing
                        End If
                    End If

                Case 6


                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            gintPrintType = 2
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1            ' "プリント準備中..."
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' Refresh redraws the panel so the preparing message is visible before
                            ' the modal print form blocks.
                            gFrmプリント範囲.CntFP.Refresh()
                            frmプリント.ShowDialog()
                            frmプリント = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1            ' "プリント中..."
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case 7 ' ＰＤＦ
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' The print form opens only when the file choice returned status 0.
                            ' Any other status leaves the message that subPDFFile_Out displayed.
                            intChk = subPDFFile_Out()
                            If intChk = 0 Then
                                gintPrintType = 3
                                frmプリント.ShowDialog()
                                frmプリント = Nothing
                            End If
                        Else
                            ' When the data fetch fails, the status line is cleared so no stale
                            ' progress text remains.
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 8  'ＣＳＶ
                    If fnc実行条件チェック() = True Then
                        If Fncデータ取得実行() = True Then
                            Call subＣＳＶ書出処理()
                        End If

                    End If

            End Select
        End With



    End Sub

    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲

            ' Output stops while the screen reports an input error, and message 17 is shown when
            ' it exists.
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                              '入力エラーが残っています。
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            ' Copies the two store options into globals for subRowData_Syori, which decides from
            ' them whether to fill store rows, total rows or both.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked


            ' Text that is not a whole number makes CInt throw here. The entry boxes are expected
            ' to hold numeric text.
            gintZaiko_Min = CInt(.txtレポートFrom.Text)
            gintZaiko_Max = CInt(.txtレポートTo.Text)

            ' The week filter defaults to 0 to 99999999, which means off. It is switched on only
            ' when the boxes are visible and hold any other range, such as 70 to 90.
            gintNowWeek_S = 0
            gintNowWeek_E = 99999999
            gblnNowWeek = False
            If .txt委託From.Visible = True Then
                gintNowWeek_S = CInt(.txt委託From.Text)
                gintNowWeek_E = CInt(.txt委託To.Text)
                If gintNowWeek_S = 0 And gintNowWeek_E = 99999999 Then
                Else
                    gblnNowWeek = True
                End If
            End If

        End With
    End Function
    ''' <summary>
    ''' Turns the screen entries into conditions on the aggregation form. A full range, From 0 and
    ''' To at or above the field's maximum, adds no condition. Otherwise the From–To pair is used,
    ''' or From alone on both ends when ToTxtFlag is not 1. For example, department 10 to 20 gives
    ''' 10..20 with ToTxtFlag 1 and 10..10 otherwise.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            If gudt項目Data(1).mintFlag <> 0 Then
                ' Store conditions come from the screen only when the store setting is 99999. Flag
                ' 10 or 11 uses the free-selection list. Any other setting pins both ends to the
                ' configured store.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()
                    Else
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 _
                           And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            If gudt項目Data(4).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 _
                   And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                    '全て
                Else
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If
            End If
            If gudt項目Data(5).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 _
                   And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                    '全て
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If
            End If


            If gudt項目Data(6).mintFlag <> 0 Then
                ' Items with Flag 10 or 11 take their codes from the free-selection screens rather
                ' than from the boxes.
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 _
                       And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                        '全て
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If

            End If

            If gudt項目Data(7).mintFlag <> 0 Then
                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 _
                       And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                        '全て
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If
                    End If
                End If

            End If

            If gudt項目Data(8).mintFlag <> 0 Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 _
                        And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If

            ' Slot numbers and parameter numbers differ here: class slot 12 feeds parameter 9,
            ' product slot 9 feeds 10, staff slot 11 feeds 11, and customer slot 10 feeds 12.
            If gudt項目Data(12).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 _
                    And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                    '全て
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(9).mintFlag <> 0 Then
                ' Product codes can have 13 digits, so the all-products limit is thirteen nines
                ' and the values are handled as Long.
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 _
                    And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If

            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 _
                    And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If

            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 _
                    And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                    '全て
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If

            If gudt項目Data(15).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 _
                    And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(16).mintFlag = 1 Then
                ' The part number is compared as text. A blank From with a To of "zzzzzzzzzzzzzzz"
                ' or later means all parts. Any other pair goes into the string range fields.
                If gFrmプリント範囲.txt品番From.Text.Trim = "" _
                    And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            If gudt項目Data(17).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 _
                    And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            If gudt項目Data(18).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 _
                    And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If

            ' Season has no boxes, so only the free-selection list can limit it.
            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                Call sub季節_範囲_To_集計()
            End If
        End With
    End Sub


    ''' <summary>
    ''' Copies only the selected store codes into a packed array on the aggregation form. With
    ''' selections F, T, F, T over codes 1, 2, 3, 4 the array becomes 2, 4 and the count 2. With
    ''' nothing selected the array is empty and the count 0, while the where flag stays True.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        '---------------------------------------
        'Fromユーザー選択画面
        Dim intUserMAX As Integer                       '最大店舗数
        Dim intI As Integer                             'ループカウンタ
        Dim intIndex As Integer

        intUserMAX = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max   '店舗数

        With gFrm集計明細
            intIndex = -1
            .gPara基本(3).blnWhereFlag = True                                        'where条件使用区分
            ' ReDim to -1 gives an empty array, so each run starts without the codes left from the
            ' previous run.
            ReDim .mudtTENPO_SET(-1)                           '配列の再定義 +
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True                   '起動時

            For intI = 0 To intUserMAX - 1                   '店舗数文繰り返し
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then   '選択されていれば
                    intIndex = intIndex + 1
                    .mintTENPO_Free_MAX = intIndex + 1
                    ReDim Preserve .mudtTENPO_SET(intIndex)                           '配列の再定義 +
                    .mudtTENPO_SET(intIndex) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' Same packing as for stores, for the selected departments, into the department array and
    ''' count.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        '---------------------------------------
        'Fromユーザー選択画面
        Dim intUserMAX As Integer                       '最大部門数
        Dim intI As Integer                             'ループカウンタ
        Dim intIndex As Integer

        intUserMAX = gFrmプリント範囲.gFrm部門選択.mintBumon_Max   '部門数

        With gFrm集計明細
            intIndex = -1
            .gPara基本(6).blnWhereFlag = True                                        'where条件使用区分
            ReDim .mudtBUMON_SET(-1)                           '配列の再定義 +
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True                   '起動時

            For intI = 0 To intUserMAX - 1                   '部門数文繰り返し
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then   '選択されていれば
                    intIndex = intIndex + 1
                    .mintBUMON_Free_MAX = intIndex + 1
                    ReDim Preserve .mudtBUMON_SET(intIndex)                           '配列の再定義 +
                    .mudtBUMON_SET(intIndex) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Same packing for the selected suppliers.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()


        '---------------------------------------
        'Fromユーザー選択画面
        Dim intUserMAX As Integer                       '最大仕入先数
        Dim intI As Integer                             'ループカウンタ
        Dim intIndex As Integer

        intUserMAX = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max    '仕入
        With gFrm集計明細
            intIndex = -1
            .gPara基本(7).blnWhereFlag = True                       '仕入
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True                                   '起動時

            For intI = 0 To intUserMAX - 1                       '仕入
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then   '選択されていれば
                    intIndex = intIndex + 1
                    .mintSIIRE_Free_MAX = intIndex + 1
                    ReDim Preserve .mudtSIIRE_SET(intIndex)
                    .mudtSIIRE_SET(intIndex) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Same packing for the selected makers.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        '---------------------------------------
        'Fromユーザー選択画面
        Dim intUserMAX As Integer                       '最大メーカー数
        Dim intI As Integer                             'ループカウンタ
        Dim intIndex As Integer

        intUserMAX = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max    'メーカー
        With gFrm集計明細

            intIndex = -1
            .gPara基本(8).blnWhereFlag = True                       'メーカー
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True                                   '起動時

            For intI = 0 To intUserMAX - 1                       'メーカー
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then   '選択されていれば
                    intIndex = intIndex + 1
                    .mintMAKER_Free_MAX = intIndex + 1
                    ReDim Preserve .mudtMAKER_SET(intIndex)
                    .mudtMAKER_SET(intIndex) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Same packing for the selected seasons, feeding parameter 29.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intUserMAX As Integer                       '季節数
        Dim intI As Integer                             'ループカウンタ
        Dim intIndex As Integer

        intUserMAX = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max   '季節数
        With gFrm集計明細

            intIndex = -1
            .gPara基本(29).blnWhereFlag = True                        '季節
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True                                    '起動時

            For intI = 0 To intUserMAX - 1                       '季節
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then   '選択されていれば
                    intIndex = intIndex + 1
                    .mintKISETU_Free_MAX = intIndex + 1
                    ReDim Preserve .mudtKISETU_SET(intIndex)
                    .mudtKISETU_SET(intIndex) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Uses the common write-dialog fields to choose the PDF file name. It always starts in the
    ''' configured PDF folder and does not remember the last folder. The status is returned so the
    ''' caller opens the print form only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intRTN As Integer

        '初期処理
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()

        intRTN = gobjCommDB.mintCSV_Write_Status

        If intRTN = 0 Then                         '0:成功
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intRTN = 1 Then                    '1:ファイルを使用中のためはき込みエラー
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intRTN = 2 Then                    '2:キャンセル
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else                                      '3:その他エラー（ファイル書込み失敗）
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
        subPDFFile_Out = intRTN
    End Function


    Private Function Fncデータ取得実行() As Boolean
        ' Sort: store ascending, then SYUUT and the five weeks descending, then product ascending.
        ' The ranking relies on this order.
        Dim strSortNm As String = " TENPO ,SYUUT desc ,SYUU0 desc ,SYUU1 desc ,SYUU2 desc ,SYUU3 desc , SYUU4 desc ,SYOHN "
        Dim dateFrom As DateTime
        Dim intDate As Integer
        Dim intDate_YMD As Long
        Dim dataView As DataView
        Dim dataTableNew As System.Data.DataTable
        Dim rowView As DataRowView

        Fncデータ取得実行 = True

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 12    'プログレスバー最大セット
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0     'プログレスバー値セット
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

        mdecRec_Cnt = 0

        gdtbMain.Clear()

        gobj日付管理.mint週開始 = gintIni週開始曜日 '初期ファイルレイアウトから取得設定
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' The base date text has its slashes removed to give the eight-digit number used by the
        ' stock pass. The same text is parsed as a date for the weekly shifts.
        intDate_YMD = CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
        dateFrom = CDate(gFrmプリント範囲.txt日付From.Text)

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            ' Pass 1 gets the week that contains the base date from the date manager and uses its
            ' start and end as the date condition. The user conditions always apply here, even
            ' with the week filter on.
            intDate = CInt(Format(dateFrom.AddDays(+0), "yyyyMMdd"))

            gobj日付管理.mintStartDate = intDate
            gobj日付管理.mintEndDate = intDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付
                .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付  '週開始日
                .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付     '週終了日

                .gPara基本(3).intGroup = 0      '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ


                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績


                Call sub集計明細_共通項目作成()

                ' The aggregation form runs each query modally. A cancel there sets the result to
                ' False, and every later block checks that result, so no further pass runs.
                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(10)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            ' Passes 2 to 5 shift the base date back 7, 14, 21 and 28 days and take the week
            ' containing each shifted date, filling SYUU1 to SYUU4.
            intDate = CInt(Format(dateFrom.AddDays(-7), "yyyyMMdd"))

            gobj日付管理.mintStartDate = intDate
            gobj日付管理.mintEndDate = intDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付
                .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付  '週開始日
                .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付     '週終了日

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ


                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績


                ' With the week filter on, the later passes set gblnTanaJanFlag in place of the
                ' screen conditions. Otherwise they apply the same conditions as the first pass.
                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(11)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            intDate = CInt(Format(dateFrom.AddDays(-14), "yyyyMMdd"))

            gobj日付管理.mintStartDate = intDate
            gobj日付管理.mintEndDate = intDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付
                .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付  '週開始日
                .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付     '週終了日

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ


                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績

                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(12)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            intDate = CInt(Format(dateFrom.AddDays(-21), "yyyyMMdd"))

            gobj日付管理.mintStartDate = intDate
            gobj日付管理.mintEndDate = intDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付
                .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付  '週開始日
                .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付     '週終了日

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ


                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績

                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(13)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            intDate = CInt(Format(dateFrom.AddDays(-28), "yyyyMMdd"))

            gobj日付管理.mintStartDate = intDate
            gobj日付管理.mintEndDate = intDate
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付
                .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付  '週開始日
                .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付     '週終了日

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ


                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績

                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(14)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If


        If Fncデータ取得実行 = True Then

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            intDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                .gPara基本(1).blnWhereFlag = True  '処理日付

                dateFrom = CDate(gFrmプリント範囲.txt日付From.Text)            'Date型 => 終了日付

                ' The year pass covers the day after the same date a year earlier through the base
                ' date, inclusive, which is 365 or 366 days, and adds into YEAR.
                .gPara基本(1).lngFrom = CLng(Format(dateFrom.AddYears(-1).AddDays(1), "yyyyMMdd")) '１年前
                .gPara基本(1).lngTo = CLng(Format(dateFrom, "yyyyMMdd"))  '処理日付

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ

                .gPara取得(51).blnGetFlag = True '売上数量計()
                .gPara明細(1).blnGetFlag = True '実績

                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(15)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then

            '-------------------------------
            '在庫数

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 7     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            With gFrm集計明細

                .subPara_new()

                .gintDataTableNo = 1 'データテーブルのインデックス
                .gintBaraType = 1 '01:部門別商品別
                .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                .gblnTanaJanFlag = False

                ' The stock pass turns the date condition off but still passes the base date. It
                ' enables a fixed set of fetch switches with intTotal41 weights of +1 and a single
                ' -1, and merges into ZAIKO.
                .gPara基本(1).blnWhereFlag = False  '処理日付
                .gPara基本(1).lngFrom = intDate_YMD     '処理日付
                .gPara基本(1).lngTo = intDate_YMD     '処理日付

                .gPara基本(3).intGroup = 0               '店舗

                .gPara基本(10).intGroup = 1     'ＪＡＮ

                .gPara取得(41).blnGetFlag = True
                .gPara取得(1).blnGetFlag = True
                .gPara取得(1).intTotal41 = 1
                .gPara取得(7).blnGetFlag = True
                .gPara取得(7).intTotal41 = 1
                .gPara取得(8).blnGetFlag = True
                .gPara取得(8).intTotal41 = 1
                .gPara取得(9).blnGetFlag = True
                .gPara取得(9).intTotal41 = 1
                .gPara取得(10).blnGetFlag = True
                .gPara取得(10).intTotal41 = 1
                .gPara取得(11).blnGetFlag = True
                .gPara取得(11).intTotal41 = -1

                .gPara明細(1).blnGetFlag = True '実績

                If gblnNowWeek = True Then
                    .gblnTanaJanFlag = True
                Else
                    Call sub集計明細_共通項目作成()
                End If

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                    Call subdtbData_To_dtbMain_Syori(0)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 8     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

            ' The stock range filter runs after every quantity pass, so rows without stock in
            ' range are dropped before sorting and ranking.
            Call Sub在庫範囲_Check()
        End If

        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 9     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示
            ' A DataView sort does not reorder the table's own Rows. The rows are therefore
            ' imported into an empty clone in view order, and gdtbMain is pointed at the clone.
            ' Clone keeps the columns, defaults and primary key.
            dataView = gdtbMain.DefaultView                 'DataViewオブジェクトの取得
            dataTableNew = gdtbMain.Clone                   '新しいテーブルの作成

            dataView.Sort = strSortNm                       'ビュー、オプションを並べ替え

            For Each rowView In dataView
                dataTableNew.ImportRow(rowView.Row)
            Next

            gdtbMain.Clear()
            gdtbMain = dataTableNew
        End If

        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 10     'プログレスバー値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示
            ' Ranking runs on the re-sorted table, giving the ORDER column per store.
            Call Sub売上順位_check()
        End If


        ' The attribute pass runs only when rows remain. It has no date condition and fills the
        ' product and department caches from its output.
        If Fncデータ取得実行 = True Then
            If gdtbMain.Rows.Count > 0 Then                 '対象データ有り
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 11     'プログレスバー値セット
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示

                '-------------------------------
                With gFrm集計明細
                    .subPara_new()

                    .gintDataTableNo = 1 'データテーブルのインデックス
                    .gintBaraType = 1 '01:部門別商品別
                    .gblnFrmDisp = True '画面ダブル押ししたとき用の機能
                    .gintTanaDate = 0 '03:棚卸し日(超主：今週日付、直前：先々週日付)
                    .gblnTanaJanFlag = False

                    .gPara基本(3).intGroup = 0               '店舗

                    .gPara基本(10).intGroup = 1     'ＪＡＮ

                    .gPara取得(68).blnGetFlag = True

                    .gPara明細(1).blnGetFlag = True '実績

                    .gPara明細(8).blnGetFlag = True

                    .gPara明細(9).blnGetFlag = True '定価
                    .gPara明細(18).blnGetFlag = True

                    .gPara明細(20).blnGetFlag = True ' 元帳表示名称

                    If gblnNowWeek = True Then
                        .gblnTanaJanFlag = True
                    Else
                        Call sub集計明細_共通項目作成()
                    End If

                    .ShowDialog()

                    If .gblnCancel = False Then
                        mdecRec_Cnt = Decimal.Add(mdecRec_Cnt, .gudtOutTable_1.Rows.Count)

                        Call SubSyohn_To_Syohn_H()
                    Else
                        Fncデータ取得実行 = False
                    End If
                End With
            End If
        End If


        ' The final row count of gdtbMain replaces the accumulated pass counts. Zero rows show the
        ' no-data message and return False, so no output is produced.
        If Fncデータ取得実行 = True Then
            'データ０件時
            mdecRec_Cnt = gdtbMain.Rows.Count
            If mdecRec_Cnt = 0 Then
                Call SubNo_Data()
                Fncデータ取得実行 = False
            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 12     'プログレスバー値セット
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示
            End If
        End If
        ' The status line is cleared and redrawn whether the run succeeded or not.
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'F1ファンクションボタンマスク

        gFrmプリント範囲.CntFP.Refresh()
    End Function


    ''' <summary>
    ''' Shows message 15, moves focus to the store box when it is enabled or to the base date
    ''' otherwise, and resets the progress bar. All of this happens only when the message exists.
    ''' </summary>
    Private Sub SubNo_Data()

        With gobjCommDB
            If .FncGET_MSG(15, 15) = True Then
                MsgBox(.mstrMsg_1)

                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0     'プログレスバー値セット
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)         'プログレス表示


            End If
        End With

    End Sub

End Class
