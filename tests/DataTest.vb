Public Class DataTest

    <Fact>
    Public Sub Stock_pass_signs_each_KBN()
        subLoadRows()
        Dim lstRows As New List(Of String)
        subRun(Sub()
                   With gFrm集計明細
                       .subPara_new()
                       .gPara取得(41).blnGetFlag = True
                       For Each intKbn In {1, 7, 8, 9, 10, 11}
                           .gPara取得(intKbn).blnGetFlag = True
                           .gPara取得(intKbn).intTotal41 = If(intKbn = 11, -1, 1)
                       Next
                       .ShowDialog()
                       Assert.False(.gblnCancel)
                       For Each r As DataRow In .gudtOutTable_1.Rows
                           lstRows.Add(r("GTENPO") & "/" & CLng(r("GSYOHN")) Mod 100 & "=" & CInt(r("TOT1_KOSU")))
                       Next
                   End With
               End Sub)
        ' 1/11: 50 + 20 - 15 (KBN 5 not counted); 3/35 has only a KBN 5 row and is left out
        Assert.Equal({"1/11=55", "1/28=35", "1/35=5", "1/59=84", "2/11=15", "2/42=10", "2/66=-4", "3/28=7"}, lstRows)
    End Sub

End Class
