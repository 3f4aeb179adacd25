Namespace clsTANAKAN_SUB
    ''' <summary>
    ''' 棚管理ワーク（TANAKAN_SUB）：端末ごとの対象店舗・商品
    ''' </summary>
    Public Class mclsTANAKAN_SUB
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer

        Public Function FncTANAKAN_SET_MT0223_Go(ByVal dtbData As DataTable) As Boolean
            Return False
        End Function
    End Class
End Namespace
