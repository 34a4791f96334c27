' A cookie-keeping HTTP client that reads the last page's form and posts it back as a browser would.
Partial Public Class Browser

    ''' <summary>
    ''' Paths passed to Get are resolved against this base, which comes from LORVETO_URL when set.
    ''' The default ends in a slash; without one, the last segment of a base path would be replaced
    ''' rather than kept.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As New Uri(If(Environment.GetEnvironmentVariable("LORVETO_URL"), "http://127.0.0.1:8080/"))
    ''' <summary>
    ''' Each Browser has its own client and cookie container, so each is a separate session. Tests
    ''' open a second Browser to act as another customer.
    ''' </summary>
    Private ReadOnly _Client As HttpClient
    ''' <summary>
    ''' Read sets Url and Html after every request, and Field, Form, Post and GridKeys all work on
    ''' them. They therefore always describe the last page fetched, and Post resolves the form
    ''' action against Url.
    ''' </summary>
    Public Url As Uri
    Public Html As String = String.Empty

    ''' <summary>
    ''' The language is sent as Accept-Language on every request; with no argument it is Italian.
    ''' </summary>
    Public Sub New(Optional language As String = "it-IT")
        _Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
        _Client.DefaultRequestHeaders.Add("Accept-Language", language)
    End Sub

    ''' <summary>
    ''' The request URI is taken from the response's own request message. Because the handler
    ''' follows redirects, this is the final page's address, which the tests check after login or
    ''' Confirm. Html is stored before the status Check, so a failing page's body stays readable.
    ''' </summary>
    Private Function Read(response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Check(response.IsSuccessStatusCode, $"{Url}: HTTP {CInt(response.StatusCode)}")
        Return Html
    End Function

    ''' <summary>
    ''' Bracketed because Get is a keyword. The call blocks on Result.
    ''' </summary>
    Public Function [Get](path As String) As String
        Return Read(_Client.GetAsync(New Uri(BaseUrl, path)).Result)
    End Function

    ''' <summary>The UniqueID of a control of the last page (a form field's name or a postback target).</summary>
    Public Function Field(id As String) As String
        ' Matches a name="…", data-uid="…" or __doPostBack('…' (the quote possibly encoded as
        ' &#39;) whose value ends in "$" plus the ID. The character class stops the match at a
        ' quote or &, so it stays within one value. For example, name="ctl00$cph$rgOrdine" with id
        ' rgOrdine gives ctl00$cph$rgOrdine. The first match in the page wins, and an ID with no
        ' "$" before it never matches.
        Dim m = Regex.Match(Html, "(?:name=""|data-uid=""|__doPostBack\((?:&#39;|'))([^""'&]*\$" & Regex.Escape(id) & ")[""'&]")
        Check(m.Success, $"no field {id} on {Url}")
        Return m.Groups(1).Value
    End Function

    ''' <summary>The form's fields as a browser posts them (checked boxes, selected options, no buttons).</summary>
    Public Function Form() As Dictionary(Of String, String)
        ' Keyed by field name, so a later field with the same name replaces an earlier one.
        Dim fields As New Dictionary(Of String, String)
        ' The tag pattern lets a quoted attribute value contain ">" without ending the tag.
        For Each tag As Match In Regex.Matches(Html, "<input\b(?:[^>""]|""[^""]*"")*>", RegexOptions.IgnoreCase)
            Dim name = Attr(tag.Value, "name"), type = If(Attr(tag.Value, "type"), "text").ToLower()
            ' Fields without a name, disabled ones and button types are skipped, as a browser
            ' sends a button only when it is clicked.
            If name Is Nothing OrElse tag.Value.Contains(" disabled") OrElse {"submit", "button", "image"}.Contains(type) Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not tag.Value.Contains("checked") Then Continue For
            ' A checked box with no value attribute sends "on"; other fields without a value send
            ' "". Values are HTML-decoded.
            fields(name) = WebUtility.HtmlDecode(If(Attr(tag.Value, "value"), If(type = "checkbox", "on", "")))
        Next
        ' With no selected option, the first option is sent, as for a single select. On the combo
        ' box this is its empty first option. The lazy match ends each select at its own closing
        ' tag.
        For Each sel As Match In Regex.Matches(Html, "<select\b[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim opt = Regex.Match(sel.Groups(2).Value, "<option[^>]*selected[^>]*>")
            If Not opt.Success Then opt = Regex.Match(sel.Groups(2).Value, "<option[^>]*>")
            If opt.Success Then fields(sel.Groups(1).Value) = WebUtility.HtmlDecode(If(Attr(opt.Value, "value"), ""))
        Next
        For Each ta As Match In Regex.Matches(Html, "<textarea\b[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            fields(ta.Groups(1).Value) = WebUtility.HtmlDecode(ta.Groups(2).Value)
        Next
        Return fields
    End Function

    ''' <summary>Posts the form back with the given fields changed (keys: full names or control IDs).</summary>
    Public Function Post(changes As Dictionary(Of String, String), Optional target As String = "", Optional argument As String = "") As String
        ' Starts from what the page would post. Keys holding "$" or starting with "__" are used as
        ' they are; any other key is taken as a control ID and resolved with Field, so
        ' "rdpDataConsegna" becomes that control's full name.
        Dim fields = Form()
        For Each kv In changes
            fields(If(kv.Key.Contains("$") OrElse kv.Key.StartsWith("__"), kv.Key, Field(kv.Key))) = kv.Value
        Next
        ' Both event fields are always overwritten, empty unless given, so the server sees the
        ' target and argument of this call and not those of the previous one.
        fields("__EVENTTARGET") = target
        fields("__EVENTARGUMENT") = argument
        ' The action is taken from the first form tag and decoded, because attribute values arrive
        ' HTML-encoded. Without one, the current path is used; either way it is resolved against
        ' Url.
        Dim action = WebUtility.HtmlDecode(If(Attr(Regex.Match(Html, "<form\b[^>]*>").Value, "action"), Url.AbsolutePath))
        Return Read(_Client.PostAsync(New Uri(Url, action), New FormUrlEncodedContent(fields)).Result)
    End Function

    ''' <summary>
    ''' Returns the first quoted value of the attribute, matched case-insensitively, or Nothing when
    ''' it is absent; callers use Nothing to pick a default.
    ''' </summary>
    Private Shared Function Attr(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\b" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

End Class

Partial Public Class Browser

    ''' <summary>The row keys (data-key) of a grid of the last page, in the order shown.</summary>
    Public Function GridKeys(gridId As String) As List(Of String)
        ' Looks for the end of an id value ending in "_" plus the grid ID.
        Dim start = Html.IndexOf("_" & gridId & """")
        Check(start > 0, $"no grid {gridId} on {Url}")
        Dim part = Html.Substring(start)
        ' The page is cut at the second data-rad="grid" after that point, so rows of a later grid
        ' are left out. With no second grid, IndexOf gives -1 and the rest of the page is kept.
        Dim other = part.IndexOf("data-rad=""grid""", part.IndexOf("data-rad=""grid""") + 1)
        If other > 0 Then part = part.Substring(0, other)
        ' Each row's data-key, in page order.
        Return Regex.Matches(part, "<tr[^>]*data-key=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

End Class
