''' <summary>
''' 自由選択画面（マスタのコード・名称をチェックで選ぶ）
''' </summary>
Public Class Frm自由選択
    Inherits System.Windows.Forms.Form
End Class

Public Class Frm店舗選択
    Inherits Frm自由選択
    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET
End Class

Public Class Frm部門選択
    Inherits Frm自由選択
    Public Structure udtBUMON_SET
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET
End Class

Public Structure udtSEL_SET
    Public blnSEL As Boolean
    Public intCd As Integer
End Structure

Public Class Frm仕入選択
    Inherits Frm自由選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udtSEL_SET
End Class

Public Class Frmメーカー選択
    Inherits Frm自由選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udtSEL_SET
End Class

Public Class Frm季節選択
    Inherits Frm自由選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udtSEL_SET
End Class
