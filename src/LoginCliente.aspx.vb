Imports System.Web
Imports System.Web.Security
Imports Telerik.Web.UI
Imports Sydadex.Base.Enumerati
Imports Sydadex.DB
Imports Sydadex.Base
Imports Sydadex.Anag
Imports Sydadex.Settings
Imports Sydadex.Shared

''' <summary>
''' Handles the customer login page. On first load it fills the labels with localized text and
''' clears any customer data left in session. On confirm it clears the session, checks the typed
''' credentials against the billing customer records, and on success stores the customer (and a
''' delivery destination if one was given) in session, writes a forms authentication cookie and
''' redirects. A user name is either a customer code alone or "customerCode-destinationCode", and
''' that form decides whether the password is matched against the customer or the destination. Each
''' rejected credential shows the same localized message in a dialog, and localized strings are
''' loaded once per session.
''' </summary>
Public Class LoginCliente
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled by AuthenticateUser and read by rbConferma_Click after it returns True; it holds the
    ''' matched customer for the current request only.
    ''' </summary>
    Private _ClienteFatt As ClientiFatt.ClienteFatt = Nothing
    ''' <summary>
    ''' rbConferma_Click compares its ID with -1 to decide whether a destination is stored in
    ''' session; the customer-only path resets it with SetDefault before returning True.
    ''' </summary>
    Private _ClienteFattDestinazione As ClienteFattDestinazioni.ClienteFattDestinazione = Nothing
    Private _LocStrings As LocStrings = Nothing

    ''' <summary>
    ''' Builds the string set on first use and caches it both in the field and in session, so later
    ''' calls in the same request or session skip the database.
    ''' </summary>
    Private Function GetLocString(Codice As Integer) As String
        If _LocStrings Is Nothing Then
            If Session(PageMethods.Key_LocStrings) Is Nothing Then
                Dim Lng As Lingua = Lingua.Italiano
                If HttpContext.Current.Request.UserLanguages IsNot Nothing Then
                    ' Italian is kept unless the browser's first preferred language does not start
                    ' with "IT". For example, "it-IT" or no header gives Italian, while "en-US"
                    ' gives English.
                    If Not HttpContext.Current.Request.UserLanguages(0).ToUpper().StartsWith("IT") Then
                        Lng = Lingua.Inglese
                    End If
                End If
                _LocStrings = New LocStrings(My.Settings.DBParams, Lng)
                Session(PageMethods.Key_LocStrings) = _LocStrings
            Else
                _LocStrings = Session(PageMethods.Key_LocStrings)
            End If
        End If
        Return _LocStrings.GetText(Codice, Nothing)
    End Function

    ''' <summary>
    ''' Returns True only when the user name resolves to a customer with the portal enabled and the
    ''' password matches the customer's or the given destination's portal password. It fills both
    ''' fields as a side effect. An exception is logged and yields False without showing the dialog.
    ''' </summary>
    Private Function AuthenticateUser() As Boolean
        Dim Result As Boolean = False

        Session("NDCLog") = String.Empty

        Try
            ' Blank or whitespace-only fields are rejected before any database access, with the
            ' same message as wrong credentials.
            If String.IsNullOrEmpty(txtUserName.Text.Trim) OrElse String.IsNullOrEmpty(txtUserPwd.Text.Trim) Then
                lblDlgMsg.Text = GetLocString(20000001)
                imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                Me.rwDlgMsg.VisibleOnPageLoad = True
            Else
                ' Splitting on '-' turns "C001" into one part, which means a customer login, and
                ' "C001-D05" into customer "C001" and destination "D05". Extra parts are ignored,
                ' so "A-B-C" is checked as customer A with destination B.
                Dim vUserName() As String = txtUserName.Text.Trim.Split("-"c)

                Using Obj As New ClientiFatt(My.Settings.DBParams)
                    _ClienteFatt.SetDefault()
                    ' An ID of -1 means the code was not found, and the next check relies on that
                    ' value.
                    _ClienteFatt.ID = Obj.GetItemID(vUserName(0))

                    If _ClienteFatt.ID.Equals(-1) Then
                        lblDlgMsg.Text = GetLocString(20000001)
                        imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                        Me.rwDlgMsg.VisibleOnPageLoad = True
                    Else

                        ' Replaces the defaulted object with the full customer record, which
                        ' carries the enable flag and password checked below.
                        _ClienteFatt = Obj.GetItem(_ClienteFatt.ID)

                        'Abbiamo trovato il cliente
                        If _ClienteFatt.PortaleB2B_FLEnable Then

                            ' Only a bare customer code authenticates against the customer's own
                            ' password.
                            If vUserName.Length = 1 Then
                                If _ClienteFatt.PortaleB2B_Password.Equals(txtUserPwd.Text.Trim) Then
                                    _ClienteFattDestinazione.SetDefault()
                                    Result = True
                                Else
                                    lblDlgMsg.Text = GetLocString(20000001)
                                    imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                                    Me.rwDlgMsg.VisibleOnPageLoad = True
                                End If

                            Else
                                'Devo cercare la destinazione
                                Using Dst As New ClienteFattDestinazioni(My.Settings.DBParams)
                                    _ClienteFattDestinazione.SetDefault()
                                    ' The destination is looked up by its own code alone;
                                    ' ownership is verified after loading.
                                    _ClienteFattDestinazione.ID = Dst.GetItemID(vUserName(1))

                                    If _ClienteFattDestinazione.ID.Equals(-1) Then
                                        lblDlgMsg.Text = GetLocString(20000001)
                                        imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                                        Me.rwDlgMsg.VisibleOnPageLoad = True
                                    Else

                                        ' The destination must belong to the customer found above
                                        ' and its own password must match, so a valid destination
                                        ' code of another customer is rejected.
                                        _ClienteFattDestinazione = Dst.GetItem(_ClienteFattDestinazione.ID)

                                        'Anche la destinazione esiste, ed e' del cliente indicato
                                        If _ClienteFattDestinazione.IDClienteFatt = _ClienteFatt.ID AndAlso _ClienteFattDestinazione.PortaleB2B_Password.Equals(txtUserPwd.Text.Trim) Then
                                            'Puo' accedere
                                            Result = True
                                        Else
                                            lblDlgMsg.Text = GetLocString(20000001)
                                            imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                                            Me.rwDlgMsg.VisibleOnPageLoad = True
                                        End If
                                    End If
                                End Using
                            End If
                        Else
                            lblDlgMsg.Text = GetLocString(20000001)
                            imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                            Me.rwDlgMsg.VisibleOnPageLoad = True
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
            Result = False
            ' Error details go only to the log; the user sees no dialog on this path.
            Log.WriteLog(Log.LevelType.Err, Log.LoggerType.Application, Nothing, ex, Nothing)
        End Try

        Return Result
    End Function

    Protected Sub rbConferma_Click(sender As Object, e As EventArgs) Handles rbConferma.Click

        ' Clearing first ensures nothing from an earlier login, including the cached localized
        ' strings, survives into this attempt.
        Session.Clear()

        If AuthenticateUser() Then

            ' Ticket user data is "customerID|language"; for example, customer 42 under an Italian
            ' thread culture gives "42|it".
            Dim Ref As String = _ClienteFatt.ID.ToString & "|" & Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName
            ' Version 1 ticket, named after the typed user name, valid for 24 hours from now and
            ' not persistent.
            Dim EncryptedRef As String = FormsAuthentication.Encrypt(New FormsAuthenticationTicket(1, txtUserName.Text.Trim, Now(), Now.AddHours(24), False, Ref))

            Session(PageMethods.Key_IDClienteFatt) = _ClienteFatt.ID
            Session(PageMethods.Key_ClienteFatt) = _ClienteFatt

            ' -1 marks a customer-only login, so pages reading these keys get -1 and Nothing.
            If _ClienteFattDestinazione.ID = -1 Then
                Session(PageMethods.Key_IDClienteFattDest) = -1
                Session(PageMethods.Key_ClienteFattDest) = Nothing
            Else
                Session(PageMethods.Key_IDClienteFattDest) = _ClienteFattDestinazione.ID
                Session(PageMethods.Key_ClienteFattDest) = _ClienteFattDestinazione
            End If

            ' Dropping the browser-language set means a later PageMethods.GetLocString builds a
            ' new one in the language it is given instead of reusing this one.
            Session(PageMethods.Key_LocStrings) = Nothing

            ' Writing the cookie directly lets it carry the ticket with the custom user data built
            ' above.
            Dim AuthCookie As New HttpCookie(FormsAuthentication.FormsCookieName, EncryptedRef)
            Response.Cookies.Add(AuthCookie)
            ' GetRedirectUrl gives the ReturnUrl query value or the configured default page;
            ' passing False keeps the response from being ended with a thread abort.
            Response.Redirect(FormsAuthentication.GetRedirectUrl(txtUserName.Text.Trim, False), False)

        End If
    End Sub

    ''' <summary>
    ''' Label and button captions come from fixed localization codes; this runs only on the initial
    ''' GET.
    ''' </summary>
    Private Sub InitUI()
        lblUserName.Text = GetLocString(10000001)
        lblUserPwd.Text = GetLocString(10000002)
        rbConferma.Text = GetLocString(10000003)
    End Sub

    Private Sub Login_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' On the first GET, the customer keys in session are wiped so the page starts with no
        ' customer selected; the forms cookie is left untouched here.
        If Not IsPostBack Then
            InitUI()

            Session(PageMethods.Key_IDClienteFatt) = Nothing
            Session(PageMethods.Key_IDClienteFattDest) = Nothing
            Session(PageMethods.Key_ClienteFatt) = Nothing
            Session(PageMethods.Key_ClienteFattDest) = Nothing

            txtUserName.Focus()
        End If
    End Sub

End Class
