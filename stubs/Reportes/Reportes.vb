' Stand-in for the report engine (Reportes.Reportes, the .mrt designer and renderer), which can't be
' had here. Only the members CFDI40 calls. A template is plain text, one printed line per line:
'   # text                      a comment, not printed
'   = text                      a heading, printed in bold
'   {Name}                      the variable Name given with AddVariable
'   {Source.Element.Attribute}  the attribute of the first element named Element (local name) that
'                               has it, in the XML bound as Source with LoadDataFromXML
'   [Source.Element] text       a band: text is printed once for each Element in Source, and inside
'                               it {Source.Element.Attribute} reads the current one
' ExportToPDF writes the filled lines as a small PDF (Helvetica, letter pages). DesignReport, the
' designer, lists on the console each field of the template with the value it holds now.
' PrintReport spools the PDF to the printer's folder under the temp folder, as there is no printer.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Public Class Reportes
    Private template As String = ""
    Private ReadOnly data As New Dictionary(Of String, XmlDocument)
    Private ReadOnly variables As New Dictionary(Of String, String)

    ' Helvetica's widths (per 1000 of the font size) of the characters 32 to 126.
    Private Shared ReadOnly Widths As Integer() = {278, 278, 355, 556, 556, 889, 667, 191, 333, 333, 389, 584, 278, 333, 278, 278,
        556, 556, 556, 556, 556, 556, 556, 556, 556, 556, 278, 278, 584, 584, 584, 556, 1015, 667, 667, 722, 722, 667, 611, 778,
        722, 278, 500, 667, 556, 833, 722, 778, 667, 778, 722, 667, 611, 722, 667, 944, 667, 667, 611, 278, 278, 278, 469, 556,
        333, 556, 556, 500, 556, 556, 278, 556, 556, 222, 222, 500, 222, 833, 556, 556, 556, 556, 333, 500, 278, 556, 500, 722,
        500, 500, 500, 334, 260, 334, 584}
    Private Const FontSize As Integer = 8, Leading As Integer = 10, Margin As Integer = 40, LinesPerPage As Integer = 71

    ' Loading a template keeps the data and variables already given.
    Public Sub LoadReport(file As String)
        template = System.IO.File.ReadAllText(file, Encoding.UTF8)
    End Sub

    Public Sub reportFromString(text As String)
        template = text
    End Sub

    Public Sub LoadDataFromXML(file As String, name As String)
        Dim doc As New XmlDocument
        doc.Load(file)
        data(name) = doc
    End Sub

    Public Sub AddVariable(name As String, value As String)
        variables(name) = value
    End Sub

    Public Function ExportToPDF(file As String) As String
        Try
            System.IO.File.WriteAllBytes(InExistingCase(file.Replace("\"c, Path.DirectorySeparatorChar)), Pdf(Render()))
            Return "Ok."
        Catch ex As Exception
            Return "Error: " & ex.Message
        End Try
    End Function

    ' The engine ran where paths ignore letter case, and CFDI40 upper-cases the whole path it
    ' exports to; here each part of the path takes the case of the entry that exists.
    Private Shared Function InExistingCase(file As String) As String
        Dim folder As String = Path.GetDirectoryName(file)
        If System.IO.File.Exists(file) OrElse Directory.Exists(file) OrElse String.IsNullOrEmpty(folder) Then Return file
        folder = InExistingCase(folder)
        If Directory.Exists(folder) Then
            For Each entry As String In Directory.GetFileSystemEntries(folder)
                If String.Equals(Path.GetFileName(entry), Path.GetFileName(file), StringComparison.OrdinalIgnoreCase) Then Return entry
            Next
        End If
        Return Path.Combine(folder, Path.GetFileName(file))
    End Function

    Public Function DesignReport() As String
        Console.WriteLine("Report designer: {0} fields", Regex.Matches(template, "\{([^{}]+)\}").Count)
        For Each field As Match In Regex.Matches(template, "\{([^{}]+)\}")
            Console.WriteLine("{0} = {1}", field.Value, Value(field.Groups(1).Value, Nothing, Nothing))
        Next
        Return "Ok."
    End Function

    ' With no printer dialog here, ShowDialog changes nothing.
    Public Function PrintReport(printerName As String, ShowDialog As Boolean) As String
        Try
            If String.IsNullOrEmpty(printerName) Then printerName = "default"
            Dim spool As String = Path.Combine(Path.GetTempPath(), "Reportes", printerName)
            Directory.CreateDirectory(spool)
            System.IO.File.WriteAllBytes(Path.Combine(spool, String.Format("{0:yyyyMMddHHmmssfff}.pdf", Now)), Pdf(Render()))
            Return "Ok."
        Catch ex As Exception
            Return "Error: " & ex.Message
        End Try
    End Function

    Private Function Render() As List(Of String)
        Dim lines As New List(Of String)
        For Each line As String In template.Replace(vbCr, "").Split(CChar(vbLf))
            If line.StartsWith("#") Then Continue For
            Dim band As Match = Regex.Match(line, "^\[(\w+)\.(\w+)\] ?(.*)$")
            If Not band.Success Then
                lines.Add(Fill(line, Nothing, Nothing))
            ElseIf data.ContainsKey(band.Groups(1).Value) Then
                For Each node As XmlElement In data(band.Groups(1).Value).SelectNodes(String.Format("//*[local-name()='{0}']", band.Groups(2).Value))
                    lines.Add(Fill(band.Groups(3).Value, node, band.Groups(1).Value & "." & band.Groups(2).Value))
                Next
            End If
        Next
        Return lines
    End Function

    Private Function Fill(text As String, current As XmlElement, band As String) As String
        Return Regex.Replace(text, "\{([^{}]+)\}", Function(m) Value(m.Groups(1).Value, current, band))
    End Function

    Private Function Value(field As String, current As XmlElement, band As String) As String
        If variables.ContainsKey(field) Then Return variables(field)
        Dim parts As String() = field.Split("."c)
        If parts.Length <> 3 OrElse Not data.ContainsKey(parts(0)) Then Return ""
        If current IsNot Nothing AndAlso band = parts(0) & "." & parts(1) Then Return current.GetAttribute(parts(2))
        Dim attribute As XmlNode = data(parts(0)).SelectSingleNode(String.Format("//*[local-name()='{0}']/@{1}", parts(1), parts(2)))
        Return If(attribute Is Nothing, "", attribute.Value)
    End Function

    ' A PDF 1.4 file: catalog, page tree, the two standard fonts, then a page and its content per
    ' 71 lines. Lines wider than the page wrap; text is WinAnsi (Latin-1) with \ ( ) escaped.
    Private Shared Function Pdf(lines As List(Of String)) As Byte()
        Dim rows As New List(Of String)
        For Each line As String In lines
            Dim font As String = If(line.StartsWith("= "), "F2", "F1")
            If font = "F2" Then line = line.Substring(2)
            For Each part As String In Wrap(line)
                rows.Add(font & part)
            Next
        Next
        Dim pages As New List(Of String)
        For first As Integer = 0 To Math.Max(rows.Count - 1, 0) Step LinesPerPage
            Dim content As New StringBuilder(String.Format("BT {0} TL {1} {2} Td" & vbLf, Leading, Margin, 792 - Margin - FontSize))
            For Each row As String In rows.Skip(first).Take(LinesPerPage)
                content.AppendFormat("/{0} {1} Tf ({2}) Tj T*" & vbLf, row.Substring(0, 2), FontSize, Escape(row.Substring(2)))
            Next
            pages.Add(content.Append("ET").ToString())
        Next
        Dim objects As New List(Of String) From {
            "<< /Type /Catalog /Pages 2 0 R >>",
            String.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", String.Join(" ", pages.Select(Function(p, i) (5 + 2 * i) & " 0 R")), pages.Count),
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>"}
        For i As Integer = 0 To pages.Count - 1
            objects.Add(String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents {0} 0 R >>", 6 + 2 * i))
            objects.Add(String.Format("<< /Length {0} >>" & vbLf & "stream" & vbLf & "{1}" & vbLf & "endstream", pages(i).Length, pages(i)))
        Next
        Dim pdfText As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Count - 1
            offsets.Add(pdfText.Length)
            pdfText.AppendFormat("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, i + 1, objects(i))
        Next
        Dim xref As Integer = pdfText.Length
        pdfText.AppendFormat("xref" & vbLf & "0 {0}" & vbLf & "0000000000 65535 f " & vbLf, objects.Count + 1)
        For Each offset As Integer In offsets
            pdfText.AppendFormat("{0:0000000000} 00000 n " & vbLf, offset)
        Next
        pdfText.AppendFormat("trailer" & vbLf & "<< /Size {0} /Root 1 0 R >>" & vbLf & "startxref" & vbLf & "{1}" & vbLf & "%%EOF" & vbLf, objects.Count + 1, xref)
        Return Encoding.GetEncoding(28591).GetBytes(pdfText.ToString())
    End Function

    Private Shared Function Wrap(line As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim start As Integer = 0, width As Double = 0
        For i As Integer = 0 To line.Length - 1
            Dim code As Integer = AscW(line(i))
            Dim charWidth As Double = If(code >= 32 AndAlso code <= 126, Widths(code - 32), 556) * FontSize / 1000
            If width + charWidth > 612 - 2 * Margin Then
                parts.Add(line.Substring(start, i - start))
                start = i
                width = 0
            End If
            width += charWidth
        Next
        parts.Add(line.Substring(start))
        Return parts
    End Function

    Private Shared Function Escape(text As String) As String
        Dim result As New StringBuilder
        For Each c As Char In text
            If c = "\"c OrElse c = "("c OrElse c = ")"c Then
                result.Append("\"c).Append(c)
            ElseIf AscW(c) < 32 OrElse (AscW(c) >= 127 AndAlso AscW(c) < 160) Then
                result.Append(" "c)
            ElseIf AscW(c) > 255 Then
                result.Append("?"c)
            Else
                result.Append(c)
            End If
        Next
        Return result.ToString()
    End Function
End Class
