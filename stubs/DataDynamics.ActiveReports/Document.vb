' Stand-in for the commercial ActiveReports engine (DataDynamics.ActiveReports), not the real one.
' A run's pages as text lines; printing writes them to a text file named after the printer in the
' temp folder, and the PDF export writes them with a predefined Japanese font (nothing embedded).
Namespace DataDynamics.ActiveReports.Document

    Public Class Document
        Public ReadOnly Property Pages As New List(Of List(Of String))
        Public ReadOnly Property Bookmarks As New List(Of String)

        Friend Function fnc全文() As String
            Dim sb As New StringBuilder
            For intP As Integer = 0 To Pages.Count - 1
                sb.AppendLine("==== " & (intP + 1) & " / " & Pages.Count & " ====")
                For Each strLine As String In Pages(intP)
                    sb.AppendLine(strLine)
                Next
            Next
            Return sb.ToString
        End Function

        ''' Appends this job to %TEMP%\<printer name>.txt (UTF-8), each page after a separator line.
        Public Sub Print(ByVal printerName As String)
            Dim strName As String = printerName
            For Each c As Char In New String(Path.GetInvalidFileNameChars) & "\/:*?""<>|"
                strName = strName.Replace(c, "_"c)
            Next
            File.AppendAllText(Path.Combine(Path.GetTempPath, strName & ".txt"), fnc全文(), New UTF8Encoding(False))
        End Sub

        ''' A4 landscape, 9 pt HeiseiKakuGo-W5 (UniJIS-UCS2-H); half-width glyphs 4.5 pt wide, so a
        ''' layout inch (16 columns) is 72 pt.
        Public Sub ExportPdf(ByVal fileName As String)
            Dim lstObj As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "",
                "<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5 /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] >>",
                "<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5 /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> /FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 632 500] >>",
                "<< /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 /FontBBox [-92 -250 1010 922] /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 737 /StemV 114 >>"}
            Dim lstKids As New List(Of String)
            For Each lstLines As List(Of String) In Pages
                Dim sb As New StringBuilder("BT /F1 9 Tf 11 TL 28 555 Td")
                For Each strLine As String In lstLines
                    sb.Append(" <")
                    For Each b As Byte In Encoding.BigEndianUnicode.GetBytes(strLine)
                        sb.Append(b.ToString("X2"))
                    Next
                    sb.Append("> Tj T*")
                Next
                sb.Append(" ET")
                lstObj.Add("<< /Length " & sb.Length & " >>" & vbLf & "stream" & vbLf & sb.ToString & vbLf & "endstream")
                lstObj.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 842 595] /Resources << /Font << /F1 3 0 R >> >> /Contents " & lstObj.Count & " 0 R >>")
                lstKids.Add(lstObj.Count & " 0 R")
            Next
            lstObj(1) = "<< /Type /Pages /Kids [" & String.Join(" ", lstKids) & "] /Count " & lstKids.Count & " >>"
            Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
            Dim lstOffset As New List(Of Integer)
            For intI As Integer = 0 To lstObj.Count - 1
                lstOffset.Add(pdf.Length)
                pdf.Append(intI + 1 & " 0 obj" & vbLf & lstObj(intI) & vbLf & "endobj" & vbLf)
            Next
            Dim intXref As Integer = pdf.Length
            pdf.Append("xref" & vbLf & "0 " & lstObj.Count + 1 & vbLf & "0000000000 65535 f" & vbCrLf)
            For Each intOffset As Integer In lstOffset
                pdf.Append(intOffset.ToString("D10") & " 00000 n" & vbCrLf)
            Next
            pdf.Append("trailer" & vbLf & "<< /Size " & lstObj.Count + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & intXref & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(fileName, Encoding.ASCII.GetBytes(pdf.ToString))
        End Sub
    End Class

End Namespace
