''' <summary>
''' 集計明細画面：条件に従い売上・在庫・商品を店舗・商品別に集計する
''' </summary>
Public Class Frm集計明細
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry per condition number (the keys of mstrCols): whether it filters, its numeric range
    ''' and a group value.
    ''' </summary>
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        ''' <summary>
        ''' Sign applied to a stock category's quantity when取得(41) totals stock; 0 leaves the
        ''' category out.
        ''' </summary>
        Public intTotal41 As Integer
    End Structure
    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure

    Public gcnnMate As Npgsql.NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    Public gblnTanaJanFlag As Boolean
    ''' <summary>
    ''' Indexed by condition number, so index 3 is the shop condition used by fncFrom.
    ''' </summary>
    Public gPara基本(30) As udtPara基本
    Public gPara取得(70) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String

    ''' <summary>
    ''' Codes chosen in free selection; fncFree passes them to the query only when the matching Free
    ''' flag is True.
    ''' </summary>
    Public mudtTENPO_SET() As Integer
    Public mudtBUMON_SET() As Integer
    Public mudtSIIRE_SET() As Integer
    Public mudtMAKER_SET() As Integer
    Public mudtKISETU_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mintKISETU_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mblnBumonFree As Boolean
    Public mblnSiireFree As Boolean
    Public mblnMakerFree As Boolean
    Public mblnKisetuFree As Boolean

    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    ''' <summary>
    ''' Kept so the 中止 button can cancel the running command from the UI thread.
    ''' </summary>
    Private mcmd As Npgsql.NpgsqlCommand        '実行中の抽出

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub subPara_new()
        ReDim gPara基本(30)
        ReDim gPara取得(70)
        ReDim gPara明細(20)
        gintDataTableNo = 0
        gintBaraType = 0
        gblnFrmDisp = False
        gintTanaDate = 0
        gblnTanaJanFlag = False
        gstrHINBANFrom = ""
        gstrHINBANTo = ""
        ' ReDim to -1 gives empty arrays, not Nothing.
        ReDim mudtTENPO_SET(-1)
        ReDim mudtBUMON_SET(-1)
        ReDim mudtSIIRE_SET(-1)
        ReDim mudtMAKER_SET(-1)
        ReDim mudtKISETU_SET(-1)
        mintTENPO_Free_MAX = 0
        mintBUMON_Free_MAX = 0
        mintSIIRE_Free_MAX = 0
        mintMAKER_Free_MAX = 0
        mintKISETU_Free_MAX = 0
        mblnTenpoFree = False
        mblnBumonFree = False
        mblnSiireFree = False
        mblnMakerFree = False
        mblnKisetuFree = False
        gblnCancel = False
    End Sub

    ''' <summary>
    ''' 表示されたら抽出を別スレッドで実行し、終われば閉じる（中止・ＤＢエラーは gblnCancel）
    ''' </summary>
    Private Sub Frm集計明細_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Filled on the worker thread and read only after the task has completed, through the
        ' timer.
        Dim dtbOut As New DataTable
        gblnCancel = False
        btn中止.Enabled = True
        ' The command and its parameters are built on the UI thread before the worker starts.
        mcmd = fncCommand()
        Dim tskRun = Task.Run(Function()
                                  Try
                                      Using da As New Npgsql.NpgsqlDataAdapter(mcmd)
                                          da.Fill(dtbOut)
                                      End Using
                                  Catch ex As Exception
                                      ' Failures come back as the message text, so reading Result
                                      ' in the timer never throws; a cancelled command also ends
                                      ' here.
                                      Return ex.Message
                                  End Try
                                  Return ""
                              End Function)
        'Mono drops a BeginInvoke from the worker inside this modal loop: a timer tick ends the run
        Dim tmrEnd As New Timer With {.Interval = 50}
        ' Polls every 50 ms and does nothing until the task is done.
        AddHandler tmrEnd.Tick, Sub()
                                    If Not tskRun.IsCompleted Then Exit Sub
                                    ' The timer is disposed first, so a later tick cannot call
                                    ' subEnd a second time.
                                    tmrEnd.Dispose()
                                    subEnd(dtbOut, tskRun.Result)
                                End Sub
        tmrEnd.Start()
    End Sub

    Private Sub subEnd(ByVal dtbOut As DataTable, ByVal strErr As String)
        ' No box appears when the error came from the user's own cancel.
        If strErr <> "" And gblnCancel = False Then
            MsgBox(strErr)
        End If
        ' An error also counts as cancelled, so the caller treats both cases alike.
        gblnCancel = gblnCancel Or strErr <> ""
        mcmd.Dispose()
        mcmd = Nothing
        ' The table is handed over in every case, even after cancel or error.
        gudtOutTable_1 = dtbOut
        Me.Close()
    End Sub

    Private Sub btn中止_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn中止.Click
        gblnCancel = True
        btn中止.Enabled = False
        If mcmd IsNot Nothing Then
            ' Cancelling makes the worker's Fill fail; that message is not shown because
            ' gblnCancel is already True.
            mcmd.Cancel()
        End If
    End Sub

    ''' <summary>
    ''' 取得(68) 商品、取得(41) 在庫（区分ごとの符号 intTotal41）、それ以外は売上数量（取得(51)）
    ''' </summary>
    Private Function fncCommand() As Npgsql.NpgsqlCommand
        Dim cmd As New Npgsql.NpgsqlCommand("", gcnnMate)
        Dim strSQL As String
        ' 取得(68) takes precedence over 取得(41), and the sales total is used when neither is set.
        If gPara取得(68).blnGetFlag Then
            ' UNION joins shop/product pairs from sales and stock without duplicates; with the
            ' LEFT JOIN, a product missing from SYOHN still gives a row with 0 and empty name.
            strSQL = "SELECT X.GTENPO, X.GSYOHN, COALESCE(S.BUMON, 0) AS TENPOJAN_KOSU, COALESCE(S.MAKER, 0) AS TENPOJAN_COUNT," &
                     " COALESCE(S.NAME, '') AS TENPOJAN_NAME, COALESCE(S.TEIKA, 0) AS TENPOJAN_DKEIN, COALESCE(S.SIIRE, 0) AS TENPOJAN_RITU" &
                     " FROM (SELECT X.TENPO AS GTENPO, X.JAN AS GSYOHN FROM " & fncFrom(cmd, "URIAGE X", True) &
                     " UNION SELECT X.TENPO, X.JAN FROM " & fncFrom(cmd, "ZAIKO X", False) & ") X" &
                     " LEFT JOIN SYOHN S ON S.KAISYA = @KAISYA AND S.JAN = X.GSYOHN ORDER BY 1, 2"
        ElseIf gPara取得(41).blnGetFlag Then
            Dim lstKBN As New List(Of Integer), lstSIGN As New List(Of Integer)
            ' Each flagged category with a nonzero sign is collected, e.g. 5 with +1 and 7 with -1
            ' gives KBN {5,7} and SIGN {1,-1}.
            For intI As Integer = 0 To 70
                If gPara取得(intI).blnGetFlag And gPara取得(intI).intTotal41 <> 0 Then
                    lstKBN.Add(intI)
                    lstSIGN.Add(gPara取得(intI).intTotal41)
                End If
            Next
            cmd.Parameters.AddWithValue("KBN", lstKBN.ToArray)
            cmd.Parameters.AddWithValue("SIGN", lstSIGN.ToArray)
            ' UNNEST of the two arrays gives (KBN, SIGN) pairs; the inner join keeps only listed
            ' categories, so category 7 rows are subtracted and others are dropped.
            strSQL = "SELECT X.TENPO AS GTENPO, X.JAN AS GSYOHN, SUM(X.KOSU * K.SIGN) AS TOT1_KOSU FROM " &
                     fncFrom(cmd, "ZAIKO X JOIN UNNEST(@KBN, @SIGN) AS K(KBN, SIGN) ON K.KBN = X.KBN", False) &
                     " GROUP BY X.TENPO, X.JAN ORDER BY 1, 2"
        Else
            ' Sums sales quantity per shop and product.
            strSQL = "SELECT X.TENPO AS GTENPO, X.JAN AS GSYOHN, SUM(X.KOSU) AS URIALL_KOSU FROM " &
                     fncFrom(cmd, "URIAGE X", True) & " GROUP BY X.TENPO, X.JAN ORDER BY 1, 2"
        End If
        cmd.CommandText = strSQL
        Return cmd
    End Function

    ''' <summary>
    ''' 基本の番号 → 列（商品属性は SYOHN S、それ以外は元テーブル X）
    ''' </summary>
    Private Shared ReadOnly mstrCols As New Dictionary(Of Integer, String) From {
        {1, "X.HIZUKE"}, {3, "X.TENPO"}, {4, "S.DAIBUN"}, {5, "S.BUNRI"}, {6, "S.BUMON"}, {7, "S.SIIRE"},
        {8, "S.MAKER"}, {9, "S.CLASS"}, {10, "X.JAN"}, {11, "X.TANTO"}, {12, "X.TOKUI"}, {20, "X.REGI"},
        {26, "S.HINBAN"}, {27, "S.COLOR"}, {28, "S.SIZE"}, {29, "S.KISETU"}}

    ''' <summary>
    ''' 元テーブルに商品マスタを付け、条件を値のパラメータ付きで付ける（担当者・得意先・レジは売上だけ）
    ''' </summary>
    Private Function fncFrom(ByVal cmd As Npgsql.NpgsqlCommand, ByVal strTable As String, ByVal blnUriage As Boolean) As String
        ' The TRUE seed keeps the WHERE valid when no condition is set.
        Dim lstWhere As New List(Of String) From {"TRUE"}
        Dim subPara = Sub(strName As String, objValue As Object)
                          ' fncFrom runs twice for the UNION query; skipping names already present
                          ' avoids duplicate parameters, and the values are the same both times.
                          If Not cmd.Parameters.Contains(strName) Then cmd.Parameters.AddWithValue(strName, objValue)
                      End Sub
        subPara("KAISYA", gintIni会社)
        For Each kv In mstrCols
            ' Conditions 11, 12 and 20 are used only on the sales table.
            If gPara基本(kv.Key).blnWhereFlag And (blnUriage Or Not (kv.Key = 11 Or kv.Key = 12 Or kv.Key = 20)) Then
                ' A free selection replaces the range, e.g. shops {1,3} give "X.TENPO = ANY(@F3)";
                ' an empty selection matches no rows.
                If fncFree(kv.Key) IsNot Nothing Then
                    lstWhere.Add(kv.Value & " = ANY(@F" & kv.Key & ")")
                    subPara("F" & kv.Key, fncFree(kv.Key))
                Else
                    lstWhere.Add(kv.Value & " BETWEEN @F" & kv.Key & " AND @T" & kv.Key)
                    ' 品番 (26) uses the text bounds and the others the numeric ones; CObj lets both
                    ' branches return Object.
                    subPara("F" & kv.Key, If(kv.Key = 26, gstrHINBANFrom, CObj(gPara基本(kv.Key).lngFrom)))
                    subPara("T" & kv.Key, If(kv.Key = 26, gstrHINBANTo, CObj(gPara基本(kv.Key).lngTo)))
                End If
            End If
        Next
        If gblnTanaJanFlag Then
            ' Limits rows to the shop/product pairs this shop and terminal have stored in
            ' TANAKAN_SUB.
            lstWhere.Add("(X.TENPO, X.JAN) IN (SELECT GTENPO, GSYOHN FROM TANAKAN_SUB WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND TNMTNO = @TNMTNO)")
            subPara("TENPO", gintIni店舗)
            subPara("TNMTNO", gintIni端末)
        End If
        ' A row without a SYOHN match has NULL S columns, so any condition on an S column drops
        ' it.
        Return strTable & " LEFT JOIN SYOHN S ON S.KAISYA = @KAISYA AND S.JAN = X.JAN WHERE " & String.Join(" AND ", lstWhere)
    End Function

    ''' <summary>
    ''' 自由選択の対象コード（選択が無ければ Nothing）
    ''' </summary>
    Private Function fncFree(ByVal intNo As Integer) As Integer()
        Select Case intNo
            ' Each code list is returned only when its free flag is on; an empty list still counts
            ' as a selection.
            Case 3 : If mblnTenpoFree Then Return mudtTENPO_SET
            Case 6 : If mblnBumonFree Then Return mudtBUMON_SET
            Case 7 : If mblnSiireFree Then Return mudtSIIRE_SET
            Case 8 : If mblnMakerFree Then Return mudtMAKER_SET
            Case 29 : If mblnKisetuFree Then Return mudtKISETU_SET
        End Select
        Return Nothing
    End Function

End Class
