' Stand-in for Telerik UI for ASP.NET AJAX: tool bar, panel bar and combo box, as plain HTML that posts back.
' Tool bar: its RadToolBarButton children render <button>s; a click calls the script function named by
' OnClientButtonClicking (sender, args: get_item().get_value(), set_cancel(true)) and, unless cancelled,
' posts back with __doPostBack(toolbar UniqueID, item Value), raising ButtonClick on the server.

<ParseChildren(False), PersistChildren(True)>
Public Class RadToolBar
    Inherits WebControl
    Implements IPostBackEventHandler

    Public Property OnClientButtonClicking As String = ""
    Public Event ButtonClick(sender As Object, e As RadToolBarEventArgs)

    Public ReadOnly Property Items As RadToolBarItemCollection
        Get
            Return New RadToolBarItemCollection(Controls.OfType(Of RadToolBarItem)().ToList())
        End Get
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div id=""{0}"" data-sid=""{1}"" data-rad=""toolbar"" data-uid=""{2}"" data-clicking=""{3}"" class=""rtb {4}"">",
                ClientID, ID, UniqueID, OnClientButtonClicking, CssClass)
        RenderChildren(w)
        w.Write("</div>")
    End Sub

    Private Sub RaisePostBackEvent(arg As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim item = Items.FindItemByValue(arg)
        If item IsNot Nothing Then RaiseEvent ButtonClick(Me, New RadToolBarEventArgs(item))
    End Sub
End Class

' An item of a tool bar or panel bar: its Value, and its Text kept in ViewState.
Public MustInherit Class ControlItem
    Inherits WebControl

    Public Property Value As String = ""

    Public Property Text As String
        Get
            Return If(CStr(ViewState("t")), "")
        End Get
        Set(value As String)
            ViewState("t") = value
        End Set
    End Property
End Class

Public Class RadToolBarItem
    Inherits ControlItem

    Public Property IsSeparator As Boolean

    Protected Overrides Sub Render(w As HtmlTextWriter)
        If IsSeparator Then
            w.Write("<span class=""rtbSep""></span>")
        Else
            w.Write("<button type=""button"" id=""{0}"" data-value=""{1}""{2}>{3}</button>", ClientID,
                    HttpUtility.HtmlAttributeEncode(Value), If(IsEnabled, "", " disabled"), HttpUtility.HtmlEncode(Text))
        End If
    End Sub
End Class

Public Class RadToolBarButton
    Inherits RadToolBarItem
End Class

Public Class RadToolBarItemCollection
    Inherits ObjectModel.ReadOnlyCollection(Of RadToolBarItem)

    Friend Sub New(items As IList(Of RadToolBarItem))
        MyBase.New(items)
    End Sub

    Public Function FindItemByValue(value As String) As RadToolBarItem
        Return Me.FirstOrDefault(Function(i) i.Value = value)
    End Function
End Class

Public Class RadToolBarEventArgs
    Inherits EventArgs

    Public ReadOnly Property Item As RadToolBarItem

    Public Sub New(item As RadToolBarItem)
        Me.Item = item
    End Sub
End Class

' Panel bar: RadPanelItem children, each a header (Text, click to fold) over its own child controls.
<ParseChildren(False), PersistChildren(True)>
Public Class RadPanelBar
    Inherits WebControl

    Public Function FindItemByValue(value As String) As RadPanelItem
        Return Controls.OfType(Of RadPanelItem)().FirstOrDefault(Function(i) i.Value = value)
    End Function

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div id=""{0}"" data-sid=""{1}"" class=""rpb {2}"">", ClientID, ID, CssClass)
        RenderChildren(w)
        w.Write("</div>")
    End Sub
End Class

<ParseChildren(False), PersistChildren(True)>
Public Class RadPanelItem
    Inherits ControlItem

    Public Property Expanded As Boolean = True

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div class=""rpiHead"">{0}</div><div class=""rpiBody""{1}>", HttpUtility.HtmlEncode(Text), If(Expanded, "", " style=""display:none"""))
        RenderChildren(w)
        w.Write("</div>")
    End Sub
End Class

' Combo box: a <select> with an empty first option, so that no selection is possible (SelectedValue
' Nothing or unknown, Text ""). Items stay in ViewState (ListControl). With AutoPostBack a change posts
' back and raises SelectedIndexChanged; OnClientSelectedIndexChanged names a script function called first.
Public Class RadComboBox
    Inherits ListControl
    Implements IPostBackDataHandler

    Public Property OnClientSelectedIndexChanged As String = ""
    Public Shadows Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

    Public Overrides Property SelectedValue As String
        Get
            Return If(SelectedItem?.Value, "")
        End Get
        Set(value As String)
            ClearSelection()
            Dim it = If(value Is Nothing, Nothing, Items.FindByValue(value))
            If it IsNot Nothing Then it.Selected = True
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return If(SelectedItem?.Text, "")
        End Get
        Set(value As String)
            ClearSelection()
            Dim it = If(String.IsNullOrEmpty(value), Nothing, Items.FindByText(value))
            If it IsNot Nothing Then it.Selected = True
        End Set
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If AutoPostBack Then Page.ClientScript.GetPostBackEventReference(Me, "")
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim js = If(OnClientSelectedIndexChanged = "", "", "Rad.call('" & OnClientSelectedIndexChanged & "',this);") &
                 If(AutoPostBack, Page.ClientScript.GetPostBackEventReference(Me, ""), "")
        w.Write("<select id=""{0}"" name=""{1}"" data-sid=""{2}"" class=""rcb {3}"" onchange=""{4}""{5}{6}><option value=""""></option>",
                ClientID, UniqueID, ID, CssClass, HttpUtility.HtmlAttributeEncode(js), If(IsEnabled, "", " disabled"),
                If(Width.IsEmpty, "", " style=""width:" & Width.ToString() & """"))
        For Each it As ListItem In Items
            w.Write("<option value=""{0}""{1}>{2}</option>", HttpUtility.HtmlAttributeEncode(it.Value), If(it.Selected, " selected", ""), HttpUtility.HtmlEncode(it.Text))
        Next
        w.Write("</select>")
    End Sub

    Private Function LoadPostData(key As String, values As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim old = SelectedItem
        SelectedValue = values(key)
        Return SelectedItem IsNot old
    End Function

    Private Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
    End Sub
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
End Class
