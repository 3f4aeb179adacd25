''' <summary>
''' 自由選択画面（マスタのコード・名称をチェックで選ぶ）
''' </summary>
Public MustInherit Class Frm自由選択
    Inherits System.Windows.Forms.Form

    Private mstrSQL As String
    ''' <summary>
    ''' Codes in list order, so the checked index i of the list is code mlstCd(i).
    ''' </summary>
    Private mlstCd As New List(Of Integer)
    ''' <summary>
    ''' Kept between calls, so the next opening shows the previous choice checked.
    ''' </summary>
    Private msetSel As New HashSet(Of Integer)
    Private lst As New CheckedListBox With {.Location = New Point(8, 8), .Size = New Size(344, 364), .CheckOnClick = True}

    ''' <summary>
    ''' strSQL はコードと名称を返し、@KAISYA（会社）と必要なら @MAIN を使う
    ''' </summary>
    Protected Sub New(ByVal strTitle As String, ByVal strSQL As String)
        mstrSQL = strSQL
        Dim btnOK As New Button With {.Text = "ＯＫ", .DialogResult = DialogResult.OK, .Location = New Point(184, 380)}
        Dim btnNG As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Location = New Point(272, 380)}
        Me.Text = strTitle
        Me.ClientSize = New Size(360, 412)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Controls.AddRange({lst, btnOK, btnNG})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnNG
    End Sub

    ''' <summary>
    ''' マスタを読んで前回の選択を付けた一覧を開き、ＯＫならチェックされたコードを subSet に渡す
    ''' </summary>
    Public Function fnc選択() As Boolean
        lst.Items.Clear()
        mlstCd.Clear()
        Using cmd As New Npgsql.NpgsqlCommand(mstrSQL, mcnnMate)
            ' Both parameters are always added; a query that uses only @KAISYA ignores MAIN, which
            ' comes from item 19's home value.
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            cmd.Parameters.AddWithValue("MAIN", gudt項目Data(19).mintHome)
            Using rdr = cmd.ExecuteReader()
                Do While rdr.Read()
                    mlstCd.Add(CInt(rdr(0)))
                    ' Each row shows the code in six digits and the name, and is checked when the
                    ' code was chosen last time.
                    lst.Items.Add(Format(CInt(rdr(0)), "000000") & "  " & CStr(rdr(1)), msetSel.Contains(CInt(rdr(0))))
                Loop
            End Using
        End Using
        ' Cancel keeps the previous choice, and subSet is not called.
        If ShowDialog() <> DialogResult.OK Then
            Return False
        End If
        ' The choice is rebuilt from the checked rows, so codes no longer returned by the query
        ' drop out.
        msetSel = New HashSet(Of Integer)(lst.CheckedIndices.Cast(Of Integer).Select(Function(i) mlstCd(i)))
        ' Both arrays have one entry per listed code in the same order.
        subSet(mlstCd.ToArray, mlstCd.Select(Function(intCd) msetSel.Contains(intCd)).ToArray)
        Return True
    End Function

    Protected MustOverride Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
End Class

Public Class Frm店舗選択
    Inherits Frm自由選択
    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET

    Public Sub New()
        MyBase.New("店舗選択", "SELECT CD, NAME FROM TENPO WHERE KAISYA = @KAISYA ORDER BY CD")
    End Sub

    Protected Overrides Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
        mintTenpo_Max = intCd.Length
        ' The index i pairs each code with its flag from the parallel array.
        mudtTENPO_SET = intCd.Select(Function(c, i) New udtTENPO_SET With {.intCd = c, .blnTSEL = blnSel(i)}).ToArray
    End Sub
End Class

Public Class Frm部門選択
    Inherits Frm自由選択
    Public Structure udtBUMON_SET
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET

    Public Sub New()
        MyBase.New("部門選択", "SELECT CD, NAME FROM BUMON WHERE KAISYA = @KAISYA ORDER BY CD")
    End Sub

    Protected Overrides Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
        mintBumon_Max = intCd.Length
        mudtBUMON_SET = intCd.Select(Function(c, i) New udtBUMON_SET With {.intCd = c, .blnBSEL = blnSel(i)}).ToArray
    End Sub
End Class

''' <summary>
''' Shared by the supplier, maker and season forms.
''' </summary>
Public Structure udtSEL_SET
    Public blnSEL As Boolean
    Public intCd As Integer
End Structure

Public Class Frm仕入選択
    Inherits Frm自由選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udtSEL_SET

    Public Sub New()
        MyBase.New("仕入先選択", "SELECT CD, NAME FROM SIIRE WHERE KAISYA = @KAISYA ORDER BY CD")
    End Sub

    Protected Overrides Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
        mintSiire_Max = intCd.Length
        mudtSiire_SET = intCd.Select(Function(c, i) New udtSEL_SET With {.intCd = c, .blnSEL = blnSel(i)}).ToArray
    End Sub
End Class

Public Class Frmメーカー選択
    Inherits Frm自由選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udtSEL_SET

    Public Sub New()
        MyBase.New("メーカー選択", "SELECT CD, NAME FROM MAKER WHERE KAISYA = @KAISYA ORDER BY CD")
    End Sub

    Protected Overrides Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
        mintmaker_Max = intCd.Length
        mudtmaker_SET = intCd.Select(Function(c, i) New udtSEL_SET With {.intCd = c, .blnSEL = blnSel(i)}).ToArray
    End Sub
End Class

''' <summary>
''' 季節：その他名称 SNAME の MAIN = 季節項目のホーム（1303）、SUB がコード
''' </summary>
Public Class Frm季節選択
    Inherits Frm自由選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udtSEL_SET

    Public Sub New()
        ' SUB serves as the code, and MAIN narrows the rows to the season item's group.
        MyBase.New("季節選択", "SELECT SUB, NAME FROM SNAME WHERE KAISYA = @KAISYA AND MAIN = @MAIN ORDER BY SUB")
    End Sub

    Protected Overrides Sub subSet(ByVal intCd() As Integer, ByVal blnSel() As Boolean)
        mintKisetu_Max = intCd.Length
        mudtKISETU_SET = intCd.Select(Function(c, i) New udtSEL_SET With {.intCd = c, .blnSEL = blnSel(i)}).ToArray
    End Sub
End Class
