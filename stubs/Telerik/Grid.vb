' Stand-in for Telerik UI for ASP.NET AJAX: RadGrid as a plain HTML table that posts back.
' - Binds once per request, just before its PreRender event (NeedDataSource first), so the page's PreRender
'   handlers see MasterTableView.Items; Rebind() has nothing more to do.
' - Paging: AllowPaging with AllowCustomPaging: the page binds one page of rows, and the pager spans
'   VirtualItemCount with PageSize. A pager link posts back __doPostBack(grid UniqueID, "Page$<zero-based index>")
'   and raises PageIndexChanged.
' - Rows: <tr data-key="<the DataKeyNames value>">; a click selects the row on the client
'   ($find(grid).selectedKey()).
' - Filter row (AllowFilteringByColumn): inputs "<UniqueID>$fv$<column>" (value) and "<UniqueID>$ff$<column>"
'   (GridKnownFunction name) set the columns' CurrentFilterValue/Function on postback; the bound DataTable is
'   filtered by them and by FilterExpression (DataView RowFilter syntax).
' - EditMode Batch: columns not ReadOnly render inputs "<UniqueID>$b$<row key>$<column>" (type number for
'   GridNumericColumn). On the next postback every row whose posted values differ from those rendered (kept
'   in ViewState) comes to BatchEditCommand, raised among the post-data changed events, before postback events.

Public Enum GridEditMode
    InPlace
    EditForms
    PopUp
    Batch
End Enum

''' <summary>
''' Only three of Telerik's filter functions exist here; any other posted function name, such as
''' StartsWith, fails to parse and falls back to Contains. BuildFilter treats every function other
''' than Contains as an equality test.
''' </summary>
Public Enum GridKnownFunction
    NoFilter
    Contains
    EqualTo
End Enum

Public MustInherit Class GridColumn
    Private _unique As String = ""

    Public Property UniqueName As String
        Get
            Return If(_unique <> "", _unique, Field)
        End Get
        Set(value As String)
            _unique = value
        End Set
    End Property

    Public Property HeaderText As String = ""
    Public Property Visible As Boolean = True
    Public Property CurrentFilterFunction As GridKnownFunction
    Public Property CurrentFilterValue As String = ""

    Friend Overridable ReadOnly Property Field As String = ""
    Friend Overridable ReadOnly Property Editable As Boolean = False
    Friend Overridable ReadOnly Property IsNumber As Boolean = False

    Friend Overridable Function Format(v As Object, c As CultureInfo) As String
        Return Convert.ToString(v, c)
    End Function

    ' Posted or rendered editor text to a value: numbers invariantly to Decimal ("" = Nothing), text as is.
    Friend Function Parse(s As String) As Object
        If Not IsNumber Then Return s
        Dim d As Decimal
        Return If(Decimal.TryParse(s.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, d), CObj(d), Nothing)
    End Function
End Class

Public Class GridBoundColumn
    Inherits GridColumn

    Public Property DataField As String = ""
    Public Property DataFormatString As String = ""
    Public Property [ReadOnly] As Boolean
    Public Property ColumnEditorID As String = ""

    Friend Overrides ReadOnly Property Field As String
        Get
            Return DataField
        End Get
    End Property

    Friend Overrides ReadOnly Property Editable As Boolean
        Get
            Return Not [ReadOnly]
        End Get
    End Property

    Friend Overrides Function Format(v As Object, c As CultureInfo) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return If(DataFormatString = "", Convert.ToString(v, c), String.Format(c, DataFormatString, v))
    End Function
End Class

Public Class GridNumericColumn
    Inherits GridBoundColumn

    Friend Overrides ReadOnly Property IsNumber As Boolean = True
End Class

Public Class GridColumnCollection
    Inherits ObjectModel.Collection(Of GridColumn)
End Class

Public Class GridDataItemCollection
    Inherits ObjectModel.Collection(Of GridDataItem)
End Class

Public Class GridTableView
    Friend Owner As RadGrid

    <ComponentModel.TypeConverter(GetType(StringArrayConverter))>
    Public Property DataKeyNames As String() = {}
    Public Property EditMode As GridEditMode
    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Columns As New GridColumnCollection
    Public ReadOnly Property Items As New GridDataItemCollection

    ''' <summary>
    ''' Gives only the declared Columns; Telerik's RenderColumns also holds the grid's structure
    ''' columns, such as the expand column and the row indicator column.
    ''' </summary>
    Public ReadOnly Property RenderColumns As GridColumn()
        Get
            Return Columns.ToArray()
        End Get
    End Property

    Public Property FilterExpression As String
        Get
            Return If(CStr(Owner.State("fx")), "")
        End Get
        Set(value As String)
            Owner.State("fx") = value
        End Set
    End Property

    Public Function GetColumn(uniqueName As String) As GridColumn
        Dim c = Columns.FirstOrDefault(Function(x) String.Equals(x.UniqueName, uniqueName, StringComparison.OrdinalIgnoreCase))
        If c Is Nothing Then Throw New ArgumentException("RadGrid " & Owner.ID & ": no column with UniqueName " & uniqueName)
        Return c
    End Function
End Class

Public Class GridItem
    Inherits TableRow
End Class

Public Class GridFilteringItem
    Inherits GridItem
End Class

Public Class GridDataItem
    Inherits GridItem

    Private ReadOnly _cells As New Dictionary(Of String, TableCell)(StringComparer.OrdinalIgnoreCase)
    Friend Key As String
    Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public Property ItemIndex As Integer

    Default Public ReadOnly Property Item(uniqueName As String) As TableCell
        Get
            Dim c As TableCell = Nothing
            If Not _cells.TryGetValue(uniqueName, c) Then Throw New ArgumentException("GridDataItem: no cell for column " & uniqueName)
            Return c
        End Get
    End Property

    Friend Sub SetCell(name As String, text As String)
        _cells(name) = New TableCell With {.Text = text}
    End Sub
End Class

Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
End Class

Public Class GridPageChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property NewPageIndex As Integer

    Public Sub New(newPageIndex As Integer)
        Me.NewPageIndex = newPageIndex
    End Sub
End Class

Public Class GridItemEventArgs
    Inherits EventArgs

    Public ReadOnly Property Item As GridItem

    Public Sub New(item As GridItem)
        Me.Item = item
    End Sub
End Class

''' <summary>
''' Unlike Telerik's command, this one has no Type and no OldValues. It only ever stands for an
''' update of an existing row, and its Item holds just the key cell.
''' </summary>
Public Class GridBatchEditingCommand
    Public ReadOnly Property NewValues As New Hashtable
    Public ReadOnly Property Item As New GridDataItem
End Class

Public Class GridBatchEditingEventArgs
    Inherits EventArgs

    Public ReadOnly Property Commands As List(Of GridBatchEditingCommand)

    Public Sub New(commands As List(Of GridBatchEditingCommand))
        Me.Commands = commands
    End Sub
End Class

' Declared on the page and named by the columns' ColumnEditorID; they render nothing.
Public MustInherit Class GridColumnEditorBase
    Inherits Control

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class

Public Class GridNumericColumnEditor
    Inherits GridColumnEditorBase
End Class

Public Class GridTextBoxColumnEditor
    Inherits GridColumnEditorBase
End Class

<ParseChildren(True), PersistChildren(False)>
Public Class RadGrid
    Inherits WebControl
    Implements IPostBackDataHandler, IPostBackEventHandler

    Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
    Public Event PageIndexChanged(sender As Object, e As GridPageChangedEventArgs)
    Public Event ItemCreated(sender As Object, e As GridItemEventArgs)
    Public Event BatchEditCommand(sender As Object, e As GridBatchEditingEventArgs)

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property MasterTableView As New GridTableView
    Public Property DataSource As Object
    Public Property AllowPaging As Boolean
    Public Property AllowCustomPaging As Boolean
    Public Property AllowFilteringByColumn As Boolean
    Public Property PageSize As Integer = 10
    Public Property VirtualItemCount As Integer

    Private _filterItem As GridFilteringItem
    Private _editCols As String() = {}
    Private _orig As New ArrayList  ' String() per rendered row: key, then the editable columns' values
    Private _commands As New List(Of GridBatchEditingCommand)

    Public Sub New()
        MasterTableView.Owner = Me
    End Sub

    Friend ReadOnly Property State As StateBag
        Get
            Return ViewState
        End Get
    End Property

    Public Property CurrentPageIndex As Integer
        Get
            Return If(CType(ViewState("p"), Integer?), 0)
        End Get
        Set(value As Integer)
            ViewState("p") = value
        End Set
    End Property

    Public Property Culture As CultureInfo
        Get
            Dim n = CStr(ViewState("c"))
            Return If(n Is Nothing, CultureInfo.CurrentCulture, CultureInfo.GetCultureInfo(n))
        End Get
        Set(value As CultureInfo)
            ViewState("c") = value.Name
        End Set
    End Property

    Private ReadOnly Property Columns As GridColumnCollection
        Get
            Return MasterTableView.Columns
        End Get
    End Property

    ' The grid binds just before PreRender on every request, after the page's events, so nothing is left to do.
    Public Sub Rebind()
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        Page.ClientScript.GetPostBackEventReference(Me, "")
        Bind()
        MyBase.OnPreRender(e)
    End Sub

    Private Shared Function GetValue(r As DataRowView, field As String) As Object
        Return If(field <> "" AndAlso r.Row.Table.Columns.Contains(field), r(field), Nothing)
    End Function

    Private Sub Bind()
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
        ' Only a DataTable is read. Any other DataSource, such as a list or a DataView, binds no
        ' rows, whereas Telerik accepts any enumerable source.
        Dim t = TryCast(DataSource, DataTable)
        Dim rows As New List(Of DataRowView)
        If t IsNot Nothing Then rows.AddRange(New DataView(t, BuildFilter(t), "", DataViewRowState.CurrentRows).Cast(Of DataRowView)())

        _filterItem = Nothing
        If AllowFilteringByColumn Then
            _filterItem = New GridFilteringItem
            RaiseEvent ItemCreated(Me, New GridItemEventArgs(_filterItem))
        End If
        _editCols = If(MasterTableView.EditMode = GridEditMode.Batch, Columns.Where(Function(c) c.Editable).Select(Function(c) c.UniqueName).ToArray(), {})
        _orig = New ArrayList
        MasterTableView.Items.Clear()
        For i = 0 To rows.Count - 1
            Dim o = rows(i)
            ' Only the first DataKeyNames entry forms the row key, while Telerik keeps every named
            ' key.
            Dim it As New GridDataItem With {.ItemIndex = i, .Key = Convert.ToString(GetValue(o, MasterTableView.DataKeyNames(0)), CultureInfo.InvariantCulture)}
            For Each c In Columns
                Dim v = GetValue(o, c.Field)
                it.Values(c.UniqueName) = v
                it.SetCell(c.UniqueName, c.Format(v, Culture))
            Next
            MasterTableView.Items.Add(it)
            _orig.Add({it.Key}.Concat(_editCols.Select(Function(n) EditText(it.Values(n)))).ToArray())
            ' Raised after the cells are already filled with formatted data, and only for data
            ' rows and the filter row. In Telerik, ItemCreated comes before data binding and also
            ' fires for the header, footer and pager items.
            RaiseEvent ItemCreated(Me, New GridItemEventArgs(it))
        Next
    End Sub

    Private Shared Function EditText(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        If TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single Then Return CDec(v).ToString("0.##########", CultureInfo.InvariantCulture)
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ' The columns' filters (and FilterExpression) as a DataView RowFilter over the table's columns.
    Private Function BuildFilter(t As DataTable) As String
        Dim parts As New List(Of String)
        If MasterTableView.FilterExpression <> "" Then parts.Add("(" & MasterTableView.FilterExpression & ")")
        For Each c In Columns
            Dim v = c.CurrentFilterValue
            If c.CurrentFilterFunction = GridKnownFunction.NoFilter OrElse String.IsNullOrEmpty(v) OrElse Not t.Columns.Contains(c.Field) Then Continue For
            Dim n = "[" & c.Field & "]", s = "CONVERT(" & n & ", 'System.String')"
            Dim likeText = String.Concat(v.Select(Function(ch) If("*%[]".Contains(ch), "[" & ch & "]", If(ch = "'"c, "''", ch.ToString()))))
            If c.CurrentFilterFunction = GridKnownFunction.Contains Then
                parts.Add(s & " LIKE '*" & likeText & "*'")
            Else
                Dim b As Boolean
                parts.Add(If(t.Columns(c.Field).DataType Is GetType(Boolean) AndAlso Boolean.TryParse(v, b), n & " = " & b.ToString(), s & " = '" & v.Replace("'", "''") & "'"))
            End If
        Next
        Return String.Join(" AND ", parts)
    End Function

    Protected Overrides Function SaveViewState() As Object
        Return New Object() {MyBase.SaveViewState(), Columns.Select(Function(c) c.HeaderText).ToArray(), _editCols, _orig}
    End Function

    Protected Overrides Sub LoadViewState(state As Object)
        Dim a = CType(state, Object())
        MyBase.LoadViewState(a(0))
        Dim h = CType(a(1), String())
        For i = 0 To Math.Min(h.Length, Columns.Count) - 1
            Columns(i).HeaderText = h(i)
        Next
        _editCols = CType(a(2), String())
        _orig = CType(a(3), ArrayList)
    End Sub

    Private Function LoadPostData(key As String, values As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        For Each c In Columns
            Dim v = values(UniqueID & "$fv$" & c.UniqueName)
            If v Is Nothing Then Continue For
            Dim f As GridKnownFunction
            c.CurrentFilterValue = v.Trim()
            If Not [Enum].TryParse(values(UniqueID & "$ff$" & c.UniqueName), f) OrElse f = GridKnownFunction.NoFilter Then f = GridKnownFunction.Contains
            c.CurrentFilterFunction = If(c.CurrentFilterValue = "", GridKnownFunction.NoFilter, f)
        Next
        _commands.Clear()
        Dim editCols = _editCols.Select(Function(n) MasterTableView.GetColumn(n)).ToArray()
        For Each r As String() In _orig
            Dim cmd As New GridBatchEditingCommand, changed = False
            For j = 0 To editCols.Length - 1
                Dim c = editCols(j)
                Dim name = If(c.Field <> "", c.Field, c.UniqueName)
                Dim posted = If(values(UniqueID & "$b$" & r(0) & "$" & c.UniqueName), r(j + 1))
                cmd.NewValues(name) = c.Parse(posted)
                If Not Equals(cmd.NewValues(name), c.Parse(r(j + 1))) Then changed = True
            Next
            If Not changed Then Continue For
            Dim keyName = MasterTableView.DataKeyNames(0)
            cmd.Item.SetCell(keyName, r(0))
            For Each c In Columns.Where(Function(x) String.Equals(x.Field, keyName, StringComparison.OrdinalIgnoreCase))
                cmd.Item.SetCell(c.UniqueName, r(0))
            Next
            _commands.Add(cmd)
        Next
        Return _commands.Count > 0
    End Function

    Private Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent BatchEditCommand(Me, New GridBatchEditingEventArgs(_commands))
    End Sub

    Private Sub RaisePostBackEvent(arg As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim n As Integer
        If arg IsNot Nothing AndAlso arg.StartsWith("Page$") AndAlso Integer.TryParse(arg.Substring(5), n) Then
            CurrentPageIndex = n
            RaiseEvent PageIndexChanged(Me, New GridPageChangedEventArgs(n))
        End If
    End Sub

    Private Shared Function Enc(s As String) As String
        Return HttpUtility.HtmlAttributeEncode(s)
    End Function

    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim cols = Columns.Where(Function(c) c.Visible).ToList()
        w.Write("<div id=""{0}"" data-sid=""{1}"" data-rad=""grid"" class=""RadGrid {2}""{3}><input type=""hidden"" name=""{4}"" value="""">",
                ClientID, ID, CssClass, If(Style.Value Is Nothing, "", " style=""" & Style.Value & """"), UniqueID)
        w.Write("<table><thead><tr>")
        For Each c In cols
            w.Write("<th{0}>{1}</th>", If(c.IsNumber, " class=""rgNum""", ""), c.HeaderText)
        Next
        w.Write("</tr>")
        If _filterItem IsNot Nothing Then
            w.Write("<tr class=""rgFilterRow"" style=""{0}"">", Enc(If(_filterItem.Style.Value, "")))
            For i = 0 To cols.Count - 1
                w.Write("<td>")
                ' The last cell also holds the inputs of the hidden columns.
                Dim own = cols(i)
                For Each c In If(i = cols.Count - 1, Columns.Where(Function(x) x Is own OrElse Not x.Visible), {own})
                    w.Write("<input type=""text"" name=""{0}$fv${1}"" data-fcol=""{1}"" value=""{2}""{4}><input type=""hidden"" name=""{0}$ff${1}"" data-ffun=""{1}"" value=""{3}"">",
                            UniqueID, c.UniqueName, Enc(c.CurrentFilterValue), c.CurrentFilterFunction, If(c.Visible, "", " hidden"))
                Next
                w.Write("</td>")
            Next
            w.Write("</tr>")
        End If
        w.Write("</thead><tbody>")
        For Each it In MasterTableView.Items
            w.Write("<tr class=""{0}"" data-key=""{1}"">", If(it.ItemIndex Mod 2 = 0, "rgRow", "rgAltRow"), Enc(it.Key))
            For Each c In cols
                w.Write(If(c.IsNumber, "<td class=""rgNum"">", "<td>"))
                If _editCols.Contains(c.UniqueName) Then
                    w.Write("<input class=""rgBatch"" type=""{0}"" name=""{1}$b${2}${3}"" value=""{4}"">", If(c.IsNumber, "number"" step=""any", "text"),
                            UniqueID, Enc(it.Key), c.UniqueName, Enc(EditText(it.Values(c.UniqueName))))
                Else
                    w.Write(HttpUtility.HtmlEncode(it(c.UniqueName).Text))
                End If
                w.Write("</td>")
            Next
            w.Write("</tr>")
        Next
        If MasterTableView.Items.Count = 0 Then w.Write("<tr><td colspan=""{0}"">&nbsp;</td></tr>", Math.Max(1, cols.Count))
        w.Write("</tbody></table>")
        ' The page count comes only from VirtualItemCount, for example 45 rows at PageSize 10 give
        ' 5 pages. Bind never cuts the rows to one page, so without custom paging every row is
        ' shown under the pager. Telerik instead pages the source itself when AllowCustomPaging is
        ' off.
        Dim pages = If(PageSize > 0, CInt(Math.Ceiling(VirtualItemCount / PageSize)), 1)
        If AllowPaging AndAlso pages > 1 Then
            Dim cur = Math.Min(CurrentPageIndex, pages - 1), first = Math.Max(0, Math.Min(cur - 5, pages - 10))
            w.Write("<div class=""rgPager"">")
            If cur > 0 Then PagerLink(w, 0, "&laquo;") : PagerLink(w, cur - 1, "&lsaquo;")
            For i = first To Math.Min(pages - 1, first + 9)
                If i = cur Then w.Write("<b>{0}</b>", i + 1) Else PagerLink(w, i, (i + 1).ToString())
            Next
            If cur < pages - 1 Then PagerLink(w, cur + 1, "&rsaquo;") : PagerLink(w, pages - 1, "&raquo;")
            w.Write(" <span>({0})</span></div>", VirtualItemCount)
        End If
        w.Write("</div>")
    End Sub

    Private Sub PagerLink(w As HtmlTextWriter, index As Integer, text As String)
        w.Write("<a href=""{0}"">{1}</a>", Enc(Page.ClientScript.GetPostBackClientHyperlink(Me, "Page$" & index)), text)
    End Sub
End Class
