' Stand-in for the commercial DataDynamics.ActiveReports report engine (not the real product).
' A small PDF writer: each page's text lines in a non-embedded Japanese CID font.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' Writes a document as a PDF: A4 landscape, one text line per report line, font Adobe-Japan1
    ''' with the UniJIS-UCS2-H encoding (not embedded) and a ToUnicode map so the text reads back.
    ''' Half-width characters are 500 units wide, the rest 1000, so the columns line up.
    ''' </summary>
    Public Class PdfExport

        Public Sub Export(ByVal objDocument As Document, ByVal strFileName As String)
            Dim lstObj As New List(Of String)   ' オブジェクト (番号 = 添字 + 1)
            Dim sbKids As New Text.StringBuilder

            lstObj.Add("<< /Type /Catalog /Pages 2 0 R >>")
            lstObj.Add("")   ' Pages (後で設定)
            lstObj.Add("<< /Type /Font /Subtype /Type0 /BaseFont /IPAGothic /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] /ToUnicode 6 0 R >>")
            lstObj.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /IPAGothic /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> /FontDescriptor 5 0 R /DW 1000 /W [1 95 500 231 632 500] >>")
            lstObj.Add("<< /Type /FontDescriptor /FontName /IPAGothic /Flags 5 /FontBBox [0 -141 1000 859] /ItalicAngle 0 /Ascent 859 /Descent -141 /CapHeight 709 /StemV 80 >>")
            lstObj.Add(fncStream(fncToUnicode()))

            For Each pg As Page In objDocument.Pages
                Dim sb As New Text.StringBuilder("BT /F1 10 Tf 12 TL 30 560 Td" & vbLf)
                For Each str As String In pg.Lines
                    sb.Append("<")
                    For Each ch As Char In str
                        sb.Append(AscW(ch).ToString("X4"))
                    Next
                    sb.Append("> Tj T*" & vbLf)
                Next
                sb.Append("ET")
                lstObj.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 842 595] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (lstObj.Count + 2) & " 0 R >>")
                sbKids.Append(lstObj.Count & " 0 R ")
                lstObj.Add(fncStream(sb.ToString()))
            Next
            lstObj(1) = "<< /Type /Pages /Kids [" & sbKids.ToString() & "] /Count " & objDocument.Pages.Count & " >>"

            ' 本体とクロスリファレンス (すべてASCII)
            Dim sbPdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim sbXref As New Text.StringBuilder("xref" & vbLf & "0 " & (lstObj.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For i As Integer = 0 To lstObj.Count - 1
                sbXref.Append(sbPdf.Length.ToString("0000000000") & " 00000 n " & vbLf)
                sbPdf.Append((i + 1) & " 0 obj" & vbLf & lstObj(i) & vbLf & "endobj" & vbLf)
            Next
            Dim intXref As Integer = sbPdf.Length
            sbPdf.Append(sbXref.ToString())
            sbPdf.Append("trailer" & vbLf & "<< /Size " & (lstObj.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & intXref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllBytes(strFileName, Text.Encoding.ASCII.GetBytes(sbPdf.ToString()))
        End Sub

        Private Function fncStream(ByVal strData As String) As String
            Return "<< /Length " & strData.Length & " >>" & vbLf & "stream" & vbLf & strData & vbLf & "endstream"
        End Function

        ''' <summary>ToUnicode CMap: every two-byte code (UCS-2) is its own Unicode value.</summary>
        Private Function fncToUnicode() As String
            Dim lstRange As New List(Of String)
            For h As Integer = 0 To 255
                If h < &HD8 OrElse h > &HDF Then lstRange.Add(String.Format("<{0:X2}00> <{0:X2}FF> <{0:X2}00>", h))
            Next
            Dim sb As New Text.StringBuilder("/CIDInit /ProcSet findresource begin 12 dict begin begincmap" & vbLf &
                "/CIDSystemInfo << /Registry (Adobe) /Ordering (UCS) /Supplement 0 >> def" & vbLf &
                "/CMapName /Adobe-Identity-UCS def /CMapType 2 def" & vbLf &
                "1 begincodespacerange <0000> <FFFF> endcodespacerange" & vbLf)
            For i As Integer = 0 To lstRange.Count - 1 Step 100
                Dim intN As Integer = Math.Min(100, lstRange.Count - i)
                sb.Append(intN & " beginbfrange" & vbLf & String.Join(vbLf, lstRange.GetRange(i, intN)) & vbLf & "endbfrange" & vbLf)
            Next
            sb.Append("endcmap CMapName currentdict /CMap defineresource pop end end")
            Return sb.ToString()
        End Function

    End Class

End Namespace
