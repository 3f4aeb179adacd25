''' <summary>
''' 設定画面：即印字のプリンター
''' </summary>
Public Class FrmMT0223_設定

    Private Sub FrmMT0223_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The combo offers every printer installed on this machine.
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' Setting Text shows the stored name even when it is not among the installed printers.
        cmbプリンター.Text = gstrPrinterNm
    End Sub

    ''' <summary>
    ''' Writes the printer into the definition file; the rest of the file stays as it is.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The whole definition is read into an object, only the printer field is changed and the
        ' object is written back, so the other settings survive; reading and writing both use
        ' Shift_JIS, so the file keeps its encoding.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New XmlSerializer(GetType(mFrmMT0223.XmlData))
        Dim xml画面定義 As mFrmMT0223.XmlData

        Using srRead_File As New StreamReader(strFile, Shift_JIS)
            xml画面定義 = serializer.Deserialize(srRead_File)
        End Using
        xml画面定義.Xmlプリンター = cmbプリンター.Text.Trim
        ' False overwrites the file instead of appending to it.
        Using srWrite_File As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(srWrite_File, xml画面定義)
        End Using

        ' The new name goes to the global and to header slot 11, so the work screen shows it at
        ' once without reloading the definition.
        gstrPrinterNm = xml画面定義.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
