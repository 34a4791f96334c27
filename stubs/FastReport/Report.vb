' Stands in for the FastReport engine (FastReport.Report): Load reads the .frx XML, Prepare runs each TableDataSource's
' SelectCommand on MariaDB (MySqlConnector) with the report parameters as @parameters, Export writes the texts as a PDF.
' No layout engine: a band's TextObjects with one Top make one line, top to bottom; a DataBand repeats per row.

Namespace Data
    Public Class DataConnection
        Public Property ConnectionString As String
        Public ReadOnly Property Tables As New List(Of TableDataSource)
    End Class

    Public Class TableDataSource
        Public Property Name As String
        Public Property SelectCommand As String
        Public Property Table As DataTable
        Friend Node As XmlElement
    End Class

    Public Class Dictionary
        Public ReadOnly Property Connections As New List(Of DataConnection)
        Friend ReadOnly Parameters As New Hashtable(StringComparer.OrdinalIgnoreCase)
    End Class
End Namespace

Friend Class TextItem
    Public X, Size As Single
    Public Bold As Boolean
    Public Text As String
End Class

Public Class Report
    Implements IDisposable

    Private doc As XmlDocument

    Public ReadOnly Property Dictionary As New Data.Dictionary

    ' The report itself (the page reaches its members as Report.Report.X).
    Public ReadOnly Property Report As Report
        Get
            Return Me
        End Get
    End Property

    Public Sub Load(fileName As String)
        doc = New XmlDocument()
        doc.Load(fileName)
        Dictionary.Connections.Clear()
        Dictionary.Parameters.Clear()
        For Each c As XmlElement In doc.SelectNodes("/Report/Dictionary/*[contains(local-name(),'DataConnection')]")
            Dim dc As New Data.DataConnection With {.ConnectionString = c.GetAttribute("ConnectionString")}
            For Each t As XmlElement In c.SelectNodes("TableDataSource")
                dc.Tables.Add(New Data.TableDataSource With {.Name = t.GetAttribute("Name"), .SelectCommand = t.GetAttribute("SelectCommand"), .Node = t})
            Next
            Dictionary.Connections.Add(dc)
        Next
        For Each p As XmlElement In doc.SelectNodes("/Report/Dictionary/Parameter")
            Dictionary.Parameters(p.GetAttribute("Name")) = DBNull.Value
        Next
    End Sub

    ' Drops the loaded report and the data its sources read.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In Dictionary.Connections.SelectMany(Function(c) c.Tables)
            t.Table?.Dispose()
        Next
        Dictionary.Connections.Clear()
        doc = Nothing
    End Sub

    Public Sub SetParameterValue(name As String, value As Object)
        Dictionary.Parameters(name) = value
    End Sub

    ' Runs every data source's SQL (CommandParameter Expression "[P]" = report parameter P); True when rows came.
    Public Function Prepare() As Boolean
        ' Returns True only when some data source gave rows, whereas FastReport's Prepare returns
        ' whether the report was prepared, with or without data.
        Dim got As Boolean = False
        For Each dc In Dictionary.Connections
            ' Every connection is opened as MariaDB through MySqlConnector, whatever its .frx
            ' element is, whereas FastReport builds the connection class that the element names.
            Using cn As New MySqlConnection(dc.ConnectionString)
                cn.Open()
                For Each t In dc.Tables
                    ' Every report parameter is bound as @name to every query, not only the
                    ' source's own CommandParameters as FastReport does.
                    Dim pars As New Hashtable(Dictionary.Parameters, StringComparer.OrdinalIgnoreCase)
                    For Each cp As XmlElement In t.Node.SelectNodes("CommandParameter")
                        ' The Expression is not evaluated as FastReport would: its brackets are
                        ' stripped and the rest is looked up as a report parameter or a
                        ' Source.Column.
                        pars(cp.GetAttribute("Name")) = Value(cp.GetAttribute("Expression").Trim("["c, "]"c), Nothing)
                    Next
                    Using cmd As New MySqlCommand(t.SelectCommand, cn)
                        For Each k As String In pars.Keys
                            cmd.Parameters.AddWithValue("@" & k, pars(k))
                        Next
                        t.Table = New DataTable(t.Name)
                        Call New MySqlDataAdapter(cmd).Fill(t.Table)
                    End Using
                    got = got OrElse t.Table.Rows.Count > 0
                Next
            End Using
        Next
        Return got
    End Function

    Public Sub Export(export As Global.FastReport.Export.Pdf.PDFExport, fileName As String)
        export.Write(Lines(), fileName)
    End Sub

    Private Function Source(name As String) As DataTable
        Return Dictionary.Connections.SelectMany(Function(c) c.Tables).FirstOrDefault(Function(t) t.Name = name)?.Table
    End Function

    ' [Source.Column] from the current row of Source (first row outside its DataBand), else a parameter.
    Private Function Value(name As String, cur As DataRow) As Object
        Dim i = name.IndexOf("."c)
        If i > 0 Then
            Dim dt = Source(name.Substring(0, i))
            Dim col = name.Substring(i + 1)
            If dt Is Nothing OrElse Not dt.Columns.Contains(col) OrElse dt.Rows.Count = 0 Then Return Nothing
            Return If(cur IsNot Nothing AndAlso cur.Table Is dt, cur, dt.Rows(0))(col)
        End If
        Return Dictionary.Parameters(name)
    End Function

    Private Function Fmt(v As Object, el As XmlElement) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Dim f = el.GetAttribute("Format"), ff = el.GetAttribute("Format.Format"), dd = el.GetAttribute("Format.DecimalDigits")
        If TypeOf v Is Date Then Return CDate(v).ToString(If(ff <> "", ff, If(CDate(v).TimeOfDay.Ticks = 0, "d", "g")))
        If (f = "Number" OrElse f = "Currency") AndAlso IsNumeric(v) Then Return CDec(v).ToString("N" & If(dd <> "", dd, "2"))
        Return Convert.ToString(v)
    End Function

    Private Function Num(el As XmlElement, attr As String, def As Single) As Single
        Return If(el.HasAttribute(attr), CSng(Val(el.GetAttribute(attr))), def)
    End Function

    Friend Function Lines() As List(Of List(Of TextItem))
        Dim res As New List(Of List(Of TextItem))
        For Each page As XmlElement In doc.SelectNodes("/Report/ReportPage")
            Dim x0 = Num(page, "LeftMargin", 10) * 72 / 25.4F
            For Each band As XmlElement In page.SelectNodes("*[contains(local-name(),'Band')]")
                Dim rows As IEnumerable(Of DataRow) = {CType(Nothing, DataRow)}
                If band.LocalName = "DataBand" Then
                    Dim dt = Source(band.GetAttribute("DataSource"))
                    rows = If(dt Is Nothing, New DataRow() {}, dt.Rows.Cast(Of DataRow)())
                End If
                For Each r In rows
                    For Each grp In band.SelectNodes("TextObject").Cast(Of XmlElement)().GroupBy(Function(e) Num(e, "Top", 0)).OrderBy(Function(g) g.Key)
                        Dim row = r
                        Dim cells = grp.Select(Function(e) Cell(e, row, x0)).ToList()
                        For k = 0 To cells.Max(Function(c) c.Count) - 1
                            Dim j = k
                            res.Add(cells.Where(Function(c) c.Count > j).Select(Function(c) c(j)).ToList())
                        Next
                    Next
                Next
            Next
        Next
        Return res
    End Function

    ' One TextObject filled for row r: a TextItem per text line (right-aligned ones end at Left+Width).
    Private Function Cell(e As XmlElement, r As DataRow, x0 As Single) As List(Of TextItem)
        Dim font = e.GetAttribute("Font")
        Dim m = Regex.Match(font, "([\d.]+)pt")
        Dim size = If(m.Success, CSng(Val(m.Groups(1).Value)), 10.0F)
        Dim text = Regex.Replace(e.GetAttribute("Text"), "\[([^\[\]]+)\]", Function(x) Fmt(Value(x.Groups(1).Value, r), e))
        Return text.Replace(vbCr, "").Split(ChrW(10)).Select(Function(s)
            Dim x = x0 + Num(e, "Left", 0) * 0.75F
            If e.GetAttribute("HorzAlign") = "Right" Then x += Num(e, "Width", 0) * 0.75F - Global.FastReport.Export.Pdf.PDFExport.Width(s) * size
            Return New TextItem With {.X = x, .Size = size, .Bold = font.Contains("Bold"), .Text = s}
        End Function).ToList()
    End Function
End Class
