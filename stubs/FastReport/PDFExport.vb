' Stands in for FastReport's PDF export (FastReport.Export.Pdf.PDFExport): writes the report's text lines
' as a plain PDF 1.4 (A4, base-14 Helvetica / Helvetica-Bold, no font file, WinAnsi text), new pages as the
' lines need. No layout engine: lines top to bottom at the x the report gives.
Namespace Export.Pdf
    Public Class PDFExport
        ' WinAnsi bytes 0x80-0x9F ("_" = unused; VB reads “ ” as quotes, hence ChrW).
        Private Const Ansi As String = "€_‚ƒ„…†‡ˆ‰Š‹Œ_Ž__‘’" & ChrW(&H201C) & ChrW(&H201D) & "•–—˜™š›œ_žŸ"

        ' Rough Helvetica width of s in em (exact for digits, . , and -), for right alignment.
        Friend Shared Function Width(s As String) As Single
            Return s.Sum(Function(c) If(" .,:;".Contains(c), 0.278F, If(c = "-"c, 0.333F, 0.556F)))
        End Function

        Private Shared Function Esc(s As String) As String
            Return String.Concat(s.Select(Function(c)
                Dim n = AscW(c), a = If(c = "_"c, -1, Ansi.IndexOf(c))
                Return If("()\".Contains(c), "\" & c, If(n > 31 AndAlso n < 127 OrElse n > 159 AndAlso n < 256, c, If(a >= 0, ChrW(128 + a), If(n < 32, " "c, "?"c))))
            End Function))
        End Function

        Friend Sub Write(lines As List(Of List(Of TextItem)), fileName As String)
            Const W As Integer = 595, H As Integer = 842, M As Integer = 36
            Dim pages As New List(Of Text.StringBuilder) From {New Text.StringBuilder}
            Dim y As Single = H - M
            For Each ln In lines
                Dim lh = If(ln.Count = 0, 10, ln.Max(Function(t) t.Size)) * 1.3F
                If y - lh < M Then pages.Add(New Text.StringBuilder) : y = H - M
                y -= lh
                For Each t In ln.Where(Function(i) i.Text.Trim() <> "")
                    pages.Last().AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /F{0} {1:0.#} Tf {2:0.##} {3:0.##} Td ({4}) Tj ET" & vbLf, If(t.Bold, 2, 1), t.Size, t.X, y, Esc(t.Text))
                Next
            Next
            ' Objects: 1 catalog, 2 pages, 3-4 fonts, then a page and its content stream per page.
            Dim objs As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [" & String.Join(" ", pages.Select(Function(p, i) $"{5 + 2 * i} 0 R")) & $"] /Count {pages.Count} >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>"}
            For i = 0 To pages.Count - 1
                objs.Add($"<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {W} {H}] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents {6 + 2 * i} 0 R >>")
                objs.Add($"<< /Length {pages(i).Length} >>" & vbLf & "stream" & vbLf & pages(i).ToString() & "endstream")
            Next
            Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf & "%" & ChrW(&HE2) & ChrW(&HE3) & ChrW(&HCF) & ChrW(&HD3) & vbLf)
            Dim offs As New List(Of Integer)
            For i = 0 To objs.Count - 1
                offs.Add(pdf.Length)
                pdf.Append($"{i + 1} 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref = pdf.Length
            pdf.Append($"xref" & vbLf & $"0 {objs.Count + 1}" & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offs
                pdf.Append(o.ToString("D10") & " 00000 n " & vbLf)
            Next
            pdf.Append($"trailer" & vbLf & $"<< /Size {objs.Count + 1} /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllBytes(fileName, pdf.ToString().Select(Function(c) CByte(AscW(c) And 255)).ToArray())
        End Sub
    End Class
End Namespace
