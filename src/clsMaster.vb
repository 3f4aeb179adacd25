''' <summary>
''' マスタクラス共通：接続と共通ＤＢオブジェクト
''' </summary>
Public Class clsMaster
    ''' <summary>
    ''' Starts as Nothing and must be given an open connection before fncRead runs.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mobjcommDB As clsCommDB

    ''' <summary>
    ''' 1行目を読み、見つかれば各列を読み取る処理に渡す
    ''' </summary>
    Protected Function fncRead(ByVal strSQL As String, ByVal subRead As Action(Of Npgsql.NpgsqlDataReader), ParamArray objPara() As Object) As Boolean
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
            ' Values are bound by position, so @P0 in the SQL takes objPara(0), @P1 takes
            ' objPara(1), and so on.
            For intI As Integer = 0 To objPara.Length - 1
                cmd.Parameters.AddWithValue("P" & intI, objPara(intI))
            Next
            Using rdr = cmd.ExecuteReader()
                ' Only the first row is used; with no row subRead is not called and the target
                ' fields keep their old values.
                If rdr.Read() = False Then
                    Return False
                End If
                subRead(rdr)
            End Using
        End Using
        Return True
    End Function
End Class

'店舗マスタ
Public Class clsTenpo
    Inherits clsMaster
End Class

'分類マスタ
Public Class clsBunri
    Inherits clsMaster
End Class

'担当者マスタ
Public Class clsTanto
    Inherits clsMaster
End Class

'仕入先マスタ
Public Class clsSiire
    Inherits clsMaster
End Class

'メーカーマスタ
Public Class clsMaker
    Inherits clsMaster
End Class

'商品マスタ
Public Class clsSyohn
    Inherits clsMaster
    Public mintSyohnTenpoLock As Integer
End Class

'部門マスタ
Public Class clsBumon
    Inherits clsMaster

    Public Structure udtBUMON
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintGRUP As Integer
    End Structure
    ''' <summary>
    ''' Upper bound 0 gives one element, which carries both the keys in and the result out.
    ''' </summary>
    Public mudtBUMON(0) As udtBUMON

    Public Sub sub部門_Clear_All()
        ' Resets keys and result to 0; calling it before setting the keys clears a GRUP left from
        ' an earlier lookup.
        mudtBUMON(0) = New udtBUMON
    End Sub

    Public Function fnc部門_get() As Boolean
        ' KAISYA and CD are read from element 0, and GRUP is written back there; a null GRUP makes
        ' GetInt32 throw.
        Return fncRead("SELECT GRUP FROM BUMON WHERE KAISYA = @P0 AND CD = @P1",
                       Sub(rdr) mudtBUMON(0).mintGRUP = rdr.GetInt32(0),
                       mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
    End Function
End Class

'システム情報
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    Public Function fncシステム_get() As Boolean
        Return fncRead("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @P0",
                       Sub(rdr)
                           ' HAJIME and SIME are read in column order 0 and 1 into the same
                           ' element that supplied KAISYA.
                           mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                           mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                       End Sub,
                       mudtSYSTM(0).mintKAISYA)
    End Function
End Class

'その他名称
Public Class clsSNAME
    Inherits clsMaster

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure
    Public mudtSNAME(0) As udtSNAME

    Public Function fncその他名_get() As Boolean
        ' This class has no clear method, so VALUE1 keeps its previous value when no row matches.
        Return fncRead("SELECT VALUE1 FROM SNAME WHERE KAISYA = @P0 AND MAIN = @P1 AND SUB = @P2",
                       Sub(rdr) mudtSNAME(0).mdecVALUE1 = rdr.GetDecimal(0),
                       mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
    End Function
End Class
