Namespace clsTANAKAN_SUB
    ''' <summary>
    ''' 棚管理ワーク（TANAKAN_SUB）：端末ごとの対象店舗・商品
    ''' </summary>
    Public Class mclsTANAKAN_SUB
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer

        ''' <summary>
        ''' この端末の行を dtbData の店舗・商品（店舗 99999 を除く）で置き換える。ＤＢエラーで False。
        ''' </summary>
        Public Function FncTANAKAN_SET_MT0223_Go(ByVal dtbData As DataTable) As Boolean
            ' A lazy query that is enumerated twice below; CInt throws on a null TENPO.
            Dim rows = dtbData.Rows.Cast(Of DataRow).Where(Function(r) CInt(r.Item("TENPO")) <> 99999)
            Try
                ' Delete and insert commit together; an error before Commit rolls both back when
                ' the transaction is disposed.
                Using trn = mcnnMate.BeginTransaction()
                    Using cmd As New Npgsql.NpgsqlCommand("DELETE FROM TANAKAN_SUB WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND TNMTNO = @TNMTNO", mcnnMate, trn)
                        cmd.Parameters.AddWithValue("KAISYA", mintKAISYA)
                        cmd.Parameters.AddWithValue("TENPO", mintTENPO)
                        cmd.Parameters.AddWithValue("TNMTNO", mintTNMTNO)
                        ' The array parameters are added before the DELETE, which ignores them,
                        ' and are reused by the INSERT on the same command.
                        cmd.Parameters.AddWithValue("GTENPO", rows.Select(Function(r) CInt(r.Item("TENPO"))).ToArray)
                        cmd.Parameters.AddWithValue("GSYOHN", rows.Select(Function(r) CLng(r.Item("SYOHN"))).ToArray)
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "INSERT INTO TANAKAN_SUB (KAISYA, TENPO, TNMTNO, GTENPO, GSYOHN)" &
                                          " SELECT @KAISYA, @TENPO, @TNMTNO, G.T, G.S FROM UNNEST(@GTENPO, @GSYOHN) AS G(T, S)"
                        cmd.ExecuteNonQuery()
                    End Using
                    trn.Commit()
                End Using
                Return True
            Catch ex As Npgsql.NpgsqlException
                Return False
            End Try
        End Function
    End Class
End Namespace
