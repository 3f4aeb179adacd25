''' <summary>
''' 集計明細画面：条件に従い売上・在庫・商品を店舗・商品別に集計する
''' </summary>
Public Class Frm集計明細
    Inherits System.Windows.Forms.Form

    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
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
    Public gPara基本(30) As udtPara基本
    Public gPara取得(70) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String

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

    Public Sub subPara_new()
    End Sub
End Class
