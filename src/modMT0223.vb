''' <summary>
''' 発注検討表の共通変数・共通関数
''' </summary>
Public Module modMT0223

    '******************************************************************************
    '   構造体定義
    '******************************************************************************
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' チェックボックス・ラジオボックスのグループ定義（詳細 1～8）
    ''' </summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each of the eight option slots repeats flag, X, Y and caption in this order.
        ''' </summary>
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm7Flag As Boolean
        Public mintchkNm7_X As Integer
        Public mintchkNm7_Y As Integer
        Public mstrchkNm7 As String
        Public mblnchkNm8Flag As Boolean
        Public mintchkNm8_X As Integer
        Public mintchkNm8_Y As Integer
        Public mstrchkNm8 As String
        ''' <summary>
        ''' Checked states exist only for slots 1 and 2.
        ''' </summary>
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty fixed header slots; gudt帳票ヘッダー項目Data below holds five such sets.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    Public Structure udtItemData
        Public intTenpo As Integer
        Public lngJan As Long
        Public strName As String
        Public intBumon As Integer
        Public intMaker As Integer
        Public intSiire As Integer
        Public intTeika As Integer
        Public intBunri As Integer
    End Structure

    '******************************************************************************
    '   共通オブジェクト
    '******************************************************************************
    Public mcnnMate As New Npgsql.NpgsqlConnection
    ''' <summary>
    ''' Holds its own connection object, separate from the module's mcnnMate, which fncMaster_Nm_Get
    ''' uses.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' Master objects start with mcnnMate and mobjcommDB set to Nothing; each must be assigned
    ''' before any fncRead-based method runs.
    ''' </summary>
    Public gobjTenpo As New clsTenpo
    Public gobjBunri As New clsBunri
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjSiire As New clsSiire
    Public gobjMaker As New clsMaker
    Public gobjSyohn As New clsSyohn
    ''' <summary>
    ''' A second clsSyohn instance, so two sets of its fields can be held at once.
    ''' </summary>
    Public gobjSyohn_h As New clsSyohn
    ''' <summary>
    ''' fncその他名_get has no clear step, so all three keys must be set before each call.
    ''' </summary>
    Public gobjSNAME As New clsSNAME
    ''' <summary>
    ''' Date ranges depend on mint週開始 and mint締日 being set before the range methods are called.
    ''' </summary>
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' These forms are created when the module is first used, not when they are shown.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' Not created here; it stays Nothing until assigned.
    ''' </summary>
    Public gcntFP As CntFunctionPanel

    Public gdtbMain As New DataTable
    ''' <summary>
    ''' gSubSyohn_Get calls Rows.Find on this table with tenpo and JAN, so it needs a two-column
    ''' primary key in that order.
    ''' </summary>
    Public gdtbSyohn_H As New DataTable
    Public gdtbBumon_H As New DataTable

    '******************************************************************************
    '   画面定義
    '******************************************************************************
    Public gudt項目Data(23) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gItemData As udtItemData

    '******************************************************************************
    '   共通変数
    '******************************************************************************
    Public gstrPGMID As String = "MT0223"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    ''' <summary>
    ''' When this is empty or only spaces, direct printing uses gstrIniプリンター instead.
    ''' </summary>
    Public gstrPrinterNm As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    '初期ファイル
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    Public gintSyohnTenpoLock As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gint処理タイプ As Integer
    ''' <summary>
    ''' Read by mFrmRptPrint on Shown: 1 previews, 2 prints at once, 3 writes a PDF to
    ''' mstrCSV_Write_File_Name; other values only run the report.
    ''' </summary>
    Public gintPrintType As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintZaiko_Min As Integer
    Public gintZaiko_Max As Integer
    Public gblnNowWeek As Boolean
    Public gintNowWeek_S As Integer
    Public gintNowWeek_E As Integer

    'ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    '******************************************************************************
    '   共通関数
    '******************************************************************************
    ''' <summary>
    ''' 店舗マスタの名称（無ければ空白）
    ''' </summary>
    Public Function fncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        ' Returns the name or an empty string; the company comes from gintIni会社.
        Return fncMaster_Nm_Get("SELECT NAME FROM TENPO WHERE KAISYA = @KAISYA AND CD = @CD", intTenpo)
    End Function

    ''' <summary>
    ''' メーカーマスタの名称（無ければ空白）
    ''' </summary>
    Public Function fncMaker_Nm_Get(ByVal intMaker As Integer) As String
        Return fncMaster_Nm_Get("SELECT NAME FROM MAKER WHERE KAISYA = @KAISYA AND CD = @CD", intMaker)
    End Function

    Private Function fncMaster_Nm_Get(ByVal strSQL As String, ByVal intCD As Integer) As String
        ' Uses the module's mcnnMate, which must already be open.
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("CD", intCD)
            ' ExecuteScalar gives the first column of the first row, so duplicate codes still
            ' return one name.
            Dim objName As Object = cmd.ExecuteScalar()
            ' Nothing means no row; DBNull means the name column is null. Both give an empty
            ' string.
            If objName Is Nothing OrElse IsDBNull(objName) Then
                Return ""
            End If
            Return CStr(objName)
        End Using
    End Function

    ''' <summary>
    ''' gdtbSyohn_H の店舗・商品の行から名称、部門、メーカー、分類、定価を dRow に写す。
    ''' 該当行が無ければ dRow はそのまま。
    ''' </summary>
    Public Sub gSubSyohn_Get(ByVal intTenpo As Integer, ByVal lngJan As Long, ByVal dRow As DataRow)
        ' The key order matches the primary key of gdtbSyohn_H, tenpo then JAN; without a primary
        ' key Find throws MissingPrimaryKeyException.
        Dim dROW_Find As DataRow = gdtbSyohn_H.Rows.Find(New Object() {intTenpo, lngJan})
        If dROW_Find Is Nothing Then
            ' A miss leaves dRow's existing values in place and reports nothing to the caller.
            Exit Sub
        End If
        ' dRow must have NAME, BUMON, MAKER, BUNRI and UKIN columns, or the assignment throws.
        dRow.Item("NAME") = dROW_Find.Item("NAME")
        dRow.Item("BUMON") = dROW_Find.Item("BUMON")
        dRow.Item("MAKER") = dROW_Find.Item("MAKER")
        dRow.Item("BUNRI") = dROW_Find.Item("BUNRI")
        ' The master's TEIKA goes into the row's UKIN column.
        dRow.Item("UKIN") = dROW_Find.Item("TEIKA")
    End Sub

End Module
