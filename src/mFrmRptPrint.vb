''' <summary>
''' 印刷画面：RptMT0223_Out を実行し、プレビュー・印字・ＰＤＦ出力する
''' </summary>
Public Class mFrmRptPrint

    ''' <summary>
    ''' The report is made here, not in New: the host creates this form before it reads the data.
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim rpt As New RptMT0223_Out

        gobjCommDB.mintPrintSEQ_999 = gobjCommDB.mintPrintSEQ_999 Mod 999 + 1     '1～999
        rpt.Run()

        Select Case gintPrintType
            Case 1      'プレビュー
                Viewer1.Document = rpt.Document
                Viewer1.Select(0, 0)
            Case 2      '即印字
                If Len(Trim(gstrPrinterNm)) > 0 Then
                    rpt.Document.Print(gstrPrinterNm)
                Else
                    rpt.Document.Print(gstrIniプリンター)
                End If
                subClose()
            Case 3      'ＰＤＦ
                rpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                subClose()
        End Select
    End Sub

    ''' <summary>
    ''' Mono ignores Close inside Shown: the window closes on the next timer tick.
    ''' </summary>
    Private Sub subClose()
        Dim tmrClose As New Timer With {.Interval = 50}
        AddHandler tmrClose.Tick, Sub()
                                      tmrClose.Dispose()
                                      Me.Close()
                                  End Sub
        tmrClose.Start()
    End Sub

End Class
