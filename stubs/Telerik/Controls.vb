' Stand-in for Telerik UI for ASP.NET AJAX: the simple controls (script manager, code block, ajax manager,
' loading panel, window, label, text box, buttons, check box, date picker). Each derives from the nearest
' ASP.NET control and renders plain HTML; the client part is the small script of Rad.js ($find, windows).

Public Class RadScriptManager
    Inherits Control

    ' Read once: the resources do not change while the site runs.
    Private Shared ReadOnly Markup As String = "<style>" & Resource("Rad.css") & "</style><script>" & Resource("Rad.js") & "</script>"

    Private Shared Function Resource(name As String) As String
        Using s = GetType(RadScriptManager).Assembly.GetManifestResourceStream(name), r As New IO.StreamReader(s)
            Return r.ReadToEnd()
        End Using
    End Function

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write(Markup)
    End Sub
End Class

' Renders its children (the markup's script blocks).
<ParseChildren(False), PersistChildren(True)>
Public Class RadCodeBlock
    Inherits Control
End Class

' ResponseScripts run in the browser once the page has loaded.
Public Class RadAjaxManager
    Inherits Control

    Public ReadOnly Property ResponseScripts As New Specialized.StringCollection

    Protected Overrides Sub Render(w As HtmlTextWriter)
        If ResponseScripts.Count = 0 Then Return
        w.Write("<script>window.addEventListener('load',function(){")
        For Each s As String In ResponseScripts
            w.Write(s & ";")
        Next
        w.Write("});</script>")
    End Sub
End Class

Public Class RadAjaxLoadingPanel
    Inherits WebControl

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class

' A dialog box over the page: open when VisibleOnPageLoad is True (this request only), else hidden until
' $find(id).show(). Its children are plain children of the page.
<ParseChildren(False), PersistChildren(True)>
Public Class RadWindow
    Inherits WebControl

    Public Property VisibleOnPageLoad As Boolean
    Public Property Title As String = ""
    Public Property Modal As Boolean = True
    ' "None" hides the title bar's close button.
    Public Property Behaviors As String = "Default"

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div id=""{0}"" data-sid=""{1}"" data-rad=""window"" class=""rw{2}"" style=""display:{3}"">",
                ClientID, ID, If(Modal, " rwModal", ""), If(VisibleOnPageLoad, "block", "none"))
        w.Write("<div class=""rwBox {0}"" style=""{1}{2}"">", CssClass, If(Width.IsEmpty, "", "width:" & Width.ToString() & ";"), If(Height.IsEmpty, "", "height:" & Height.ToString()))
        w.Write("<div class=""rwTitle"">{0}{1}</div><div class=""rwContent"">", HttpUtility.HtmlEncode(Title),
                If(Behaviors = "None", "", "<a class=""rwClose"" href=""#"">&#x2715;</a>"))
        RenderChildren(w)
        w.Write("</div></div></div>")
    End Sub
End Class

Public Class RadLabel
    Inherits Label
End Class

Public Class RadTextBox
    Inherits TextBox
End Class

' AutoPostBack (default) renders a submit button raising Click; OnClientClicked names a script function
' called with ($find(button), args) before that.
Public Class RadButton
    Inherits Button

    Public Property AutoPostBack As Boolean = True
    Public Property OnClientClicked As String = ""

    Protected Overrides Sub Render(w As HtmlTextWriter)
        If AutoPostBack Then Page.ClientScript.RegisterForEventValidation(UniqueID)
        w.AddAttribute("type", If(AutoPostBack, "submit", "button"))
        w.AddAttribute("id", ClientID)
        w.AddAttribute("name", UniqueID)
        w.AddAttribute("value", Text)
        w.AddAttribute("data-sid", ID)
        w.AddAttribute("class", ("rbButton " & CssClass).Trim())
        If Not IsEnabled Then w.AddAttribute("disabled", "disabled")
        If OnClientClicked <> "" Then w.AddAttribute("onclick", "Rad.call('" & OnClientClicked & "',this)")
        If Not Width.IsEmpty Then w.AddStyleAttribute("width", Width.ToString())
        w.RenderBeginTag("input")
        w.RenderEndTag()
    End Sub
End Class

Public Class RadCheckBox
    Inherits CheckBox
End Class

Public Class ImageButtonClickEventArgs
    Inherits EventArgs
End Class

' A button (image and/or text) posting back with __doPostBack, so it is never the form's default button.
Public Class RadImageButton
    Inherits ImageButton
    Implements IPostBackEventHandler

    Public Shadows Property Text As String = ""
    Public Property OnClientClicked As String = ""
    Public Shadows Event Click(sender As Object, e As ImageButtonClickEventArgs)

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Page.ClientScript.GetPostBackEventReference(Me, "")
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim js = If(OnClientClicked = "", "", "Rad.call('" & OnClientClicked & "',this);") & Page.ClientScript.GetPostBackEventReference(Me, "")
        w.Write("<button type=""button"" id=""{0}"" data-sid=""{1}"" class=""rbButton {2}"" title=""{3}"" onclick=""{4}""{5}>",
                ClientID, ID, CssClass, HttpUtility.HtmlAttributeEncode(ToolTip), HttpUtility.HtmlAttributeEncode(js), If(IsEnabled, "", " disabled"))
        If ImageUrl <> "" Then w.Write("<img src=""{0}"" alt="""">", ResolveClientUrl(ImageUrl))
        w.Write(HttpUtility.HtmlEncode(Text) & "</button>")
    End Sub

    Private Sub RaisePostBack(arg As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent Click(Me, New ImageButtonClickEventArgs)
    End Sub
End Class

' An <input type="date">; SelectedDate is kept in ViewState (a disabled input posts nothing).
Public Class RadDatePicker
    Inherits WebControl
    Implements IPostBackDataHandler

    Public Property SelectedDate As Date?
        Get
            Return CType(ViewState("d"), Date?)
        End Get
        Set(value As Date?)
            ViewState("d") = value
        End Set
    End Property

    Public Property FocusedDate As Date

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<input type=""date"" id=""{0}"" name=""{1}"" data-sid=""{2}"" class=""{3}"" value=""{4}""{5}>", ClientID, UniqueID, ID, CssClass,
                If(SelectedDate.HasValue, SelectedDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), ""), If(IsEnabled, "", " disabled"))
    End Sub

    Private Function LoadPostData(key As String, values As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim d As Date
        If Date.TryParseExact(values(key), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then SelectedDate = d Else SelectedDate = Nothing
        Return False
    End Function

    Private Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class
