' Shows a logged-in billing customer their order documents in a paged grid, optionally narrowed to
' one delivery destination, with all labels in the customer's language. Page_Init reads the
' customer and destination from session, or redirects to login when no customer ID is present.
' Page_Load stores the initial WHERE filter in ViewState. The orders grid's NeedDataSource handler
' turns that filter and the stored page number into one page of header IDs, then loads those rows.
' The destinations grid is filled only when no destination is active, and its row count decides
' whether the orders grid shows the destination column.
Imports Sydadex.Base.Enumerati
Imports Sydadex.Doc
Imports Sydadex.Anag
Imports Telerik.Web.UI

Public Class OrdiniClienti
    Inherits System.Web.UI.Page

    ' oggetto utile per standardizzare metodi comuni di utilità generale
    Private ReadOnly _PageMethods As New PageMethods

    '----------------------------------------------------------------------------------------------------
    Private _ClienteFatt As ClientiFatt.ClienteFatt
    ''' <summary>
    ''' Destination details taken from session in Page_Init; only Descrizione is read, and only when
    ''' IDClienteFattDest is not -1.
    ''' </summary>
    Private _ClienteFattDestinazione As ClienteFattDestinazioni.ClienteFattDestinazione = Nothing
    ''' <summary>
    ''' Customer ID set in Page_Init before any handler runs, so every filter built later includes
    ''' it.
    ''' </summary>
    Private _IDClienteFatt As Integer
    '----------------------------------------------------------------------------------------------------
    ' preserva l'ID del cliente destinazione attivo nella vista
    Property IDClienteFattDest As Integer
        Get
            ' A value of -1 means no destination is selected; CInt of a missing ViewState entry
            ' gives 0, not -1.
            Return CInt(ViewState("IDClienteFattDest"))
        End Get
        Set(ByVal value As Integer)
            ViewState("IDClienteFattDest") = value
        End Set
    End Property
    ' restituisce la DataTable delle destinazioni
    Private Function DataTableDestinazioni() As DataTable
        ' With no cached table in session, the customer's destinations are queried with ID,
        ' description and full address, sorted by description.
        If Session("Destinazioni") Is Nothing Then
            Using cf As New ClienteFattDestinazioni(My.Settings.DBParams)
                ' Example: customer 42 gives "<IDClienteFatt column> = 42".
                Dim strWhere As String = String.Format("{0} = {1}", ClienteFattDestinazioni.ColName.IDClienteFatt, _IDClienteFatt)
                Dim strOrder As String = ClienteFattDestinazioni.ColName.Descrizione
                Dim dt As DataTable = cf.ItemList(
                    New String() {ClienteFattDestinazioni.ColName.IDClienteFattDest,
                                  ClienteFattDestinazioni.ColName.Descrizione,
                                  ClienteFattDestinazioni.ColName.IndirizzoCompleto},
                                  strWhere, strOrder)
                Return dt
            End Using
        Else
            Return DirectCast(Session("Destinazioni"), DataTable)
        End If
    End Function
    Private Sub rgDestinazioni_NeedDataSource(sender As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rgDestinazioni.NeedDataSource
        ' carica i dati nella griglia solo per la selezione iniziale
        If IDClienteFattDest = -1 Then
            rgDestinazioni.DataSource = DataTableDestinazioni()
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------
    ' imposta il filtro WHERE
    Private Sub ApplicaFiltro()

        ' The {3:D} format writes the enum as its integer value, so CodTipo is compared with the
        ' numeric code of the order type rather than its name.
        Dim strFiltro As String = String.Format("{0} = {1} AND {2} = {3:D}",
                    DocVendTestate.ColName.IDClienteFatt, _IDClienteFatt,
                    DocVendTestate.ColName.CodTipo, DocVendTestata_Tipo.Ordine)
        ' filtro per cliente destinazione
        If IDClienteFattDest <> -1 Then
            ' Example: destination 7 appends " AND <IDClienteFattDest column> = 7" to the customer
            ' and type filter.
            strFiltro = String.Format("{0} AND {1} = {2}",
                        strFiltro,
                        DocVendTestate.ColName.IDClienteFattDest, IDClienteFattDest)
        End If
        ' Paging restarts at 1 because the new filter may match fewer pages than the one currently
        ' shown; Rebind then runs NeedDataSource with the new values.
        ViewState("GridPageNum") = 1
        ViewState("Filtro") = strFiltro
        rgOrdini.Rebind()

    End Sub
    Private Sub rgOrdini_PageIndexChanged(sender As Object, e As Telerik.Web.UI.GridPageChangedEventArgs) Handles rgOrdini.PageIndexChanged
        ' The grid's page index starts at 0, while the stored page number starts at 1, so index 0
        ' is stored as page 1.
        ViewState("GridPageNum") = e.NewPageIndex + 1
    End Sub
    Private Sub rgOrdini_NeedDataSource(sender As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rgOrdini.NeedDataSource

        ' The null-conditional call leaves the filter as Nothing when none is stored, and that
        ' Nothing reaches both GetPageIDs and Count.
        Dim strFiltro As String = ViewState("Filtro")?.ToString
        Dim strWhere As String = String.Empty
        Dim intPageNum As Integer = If(ViewState("GridPageNum") Is Nothing, 1, CInt(ViewState("GridPageNum")))
        ' Newest first: date descending, then number descending to order documents with the same
        ' date.
        Dim sort As String = String.Format("{0} DESC, {1} DESC", DocVendTestate.ColName.Data, DocVendTestate.ColName.Numero)

        Using obj As New DocVendTestate(My.Settings.DBParams)

            ' Only the IDs of the requested page are fetched here; the full rows are loaded by a
            ' second query on those IDs.
            Dim list As Collections.ObjectModel.Collection(Of Long) = obj.GetPageIDs(intPageNum, rgOrdini.PageSize, strFiltro, Nothing)

            ' When list is Nothing the comparison yields Nothing, which If treats as False.
            If list?.Count > 0 Then
                ' Example: IDs 15, 9 and 3 produce "<IDDocVendTestata column> IN (15,9,3)".
                strWhere = String.Format("{0} IN ({1})", DocVendTestate.ColName.IDDocVendTestata, String.Join(",", list))
            End If
            If String.IsNullOrWhiteSpace(strWhere) Then
                ' When the page has no IDs, the condition on -1 keeps a WHERE clause in the query
                ' instead of an empty string.
                strWhere = String.Format("{0} = -1", DocVendTestate.ColName.IDDocVendTestata)
            End If

            ' The total count over the whole filter lets the grid show all page numbers even
            ' though only one page of rows is bound.
            rgOrdini.VirtualItemCount = obj.Count(strFiltro)
            ' The sort is applied again because the IN list carries no order, and rows are loaded
            ' in the customer's language.
            rgOrdini.DataSource = obj.ItemList(Nothing, strWhere, sort, _PageMethods.GetLinguaClienteFatt(Session))

        End Using

    End Sub
    Private Sub rgOrdini_PreRender(sender As Object, e As EventArgs) Handles rgOrdini.PreRender
        ' The destination column is shown only when all destinations are listed and the customer
        ' has at least one destination; with one destination selected, every row would show the
        ' same value.
        rgOrdini.MasterTableView.GetColumn("ClienteDest_Descrizione").Visible = IDClienteFattDest = -1 AndAlso rgDestinazioni.MasterTableView.Items.Count > 0
    End Sub
    '----------------------------------------------------------------------------------------------------
    ' inizializza la UI con tutte le stringhe
    Private Sub InitUIMsg()

        Dim Lingua As Lingua = _PageMethods.GetLinguaClienteFatt(Session)
        ' The message reaches client script as a hidden field, and registering it on every load
        ' keeps it present after postbacks.
        ClientScript.RegisterHiddenField("hfMsg_WarnSelOrdineEdit", _PageMethods.GetLocString(20000047, Lingua, Session, "<br>"))

    End Sub
    Private Sub InitUI()

        Dim Lingua As Lingua = _PageMethods.GetLinguaClienteFatt(Session)

        ' Example: name "Alfa" with an empty Cognome gives "Alfa ", and with Cognome "Beta" gives
        ' "Alfa Beta "; the trailing space separates the name from what follows.
        Dim strTitleRagioneSociale As String = String.Format("{0}{1}", _ClienteFatt.RagioneSociale, If(String.IsNullOrEmpty(_ClienteFatt.Cognome),
                                                                                                       Space(1),
                                                                                                       String.Format(" {0} ", _ClienteFatt.Cognome)))
        ' The destination object is read only when a destination is active.
        Dim strTitleDest As String = If(IDClienteFattDest = -1,
                                                            String.Empty,
                                                            String.Format(" ({0}) ", _ClienteFattDestinazione.Descrizione))
        lblPageTitle.Text = String.Format("{0}{1}- {2}", strTitleRagioneSociale, strTitleDest, _PageMethods.GetLocString(10000094, Lingua, Session, "<br>"))

        ' toolbar principale
        With tbMain.Items
            .FindItemByValue("New").Text = _PageMethods.GetLocString(10000047, Lingua, Session, "<br>")
            .FindItemByValue("Edit").Text = _PageMethods.GetLocString(10000015, Lingua, Session, "<br>")
            .FindItemByValue("Close").Text = _PageMethods.GetLocString(10000019, Lingua, Session, "<br>")
        End With

        ' EN uses en-GB and any other language uses it-IT, which sets the grid's date and number
        ' formats.
        If Lingua = Lingua.EN Then
            rgOrdini.Culture = New Globalization.CultureInfo("en-GB")
        Else
            rgOrdini.Culture = New Globalization.CultureInfo("it-IT")
        End If

        With rgOrdini.MasterTableView
            .GetColumn("DescrStato").HeaderText = _PageMethods.GetLocString(10000089, Lingua, Session, "<br>")
            .GetColumn("Numero").HeaderText = _PageMethods.GetLocString(10000090, Lingua, Session, "<br>")
            .GetColumn("Data").HeaderText = _PageMethods.GetLocString(10000062, Lingua, Session, "<br>")
            .GetColumn("DataConsegna").HeaderText = _PageMethods.GetLocString(10000112, Lingua, Session, "<br>")
            .GetColumn("ClienteDest_Descrizione").HeaderText = _PageMethods.GetLocString(10000111, Lingua, Session, "<br>")
            .GetColumn("Imponibile").HeaderText = _PageMethods.GetLocString(10000091, Lingua, Session, "<br>")
            .GetColumn("Imposta").HeaderText = _PageMethods.GetLocString(10000092, Lingua, Session, "<br>")
            .GetColumn("Totale").HeaderText = _PageMethods.GetLocString(10000093, Lingua, Session, "<br>")
        End With

        With rgDestinazioni.MasterTableView
            .GetColumn("Descrizione").HeaderText = _PageMethods.GetLocString(10000071, Lingua, Session, "<br>")
            .GetColumn("IndirizzoCompleto").HeaderText = _PageMethods.GetLocString(10000061, Lingua, Session, "<br>")
        End With

        rbSelCliFattDestClose.Text = _PageMethods.GetLocString(10000019, Lingua, Session, "<br>")

    End Sub
    '----------------------------------------------------------------------------------------------------
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' A missing or zero customer ID counts as not logged in; the ReturnUrl brings the user
        ' back to this page after login.
        If Session(PageMethods.Key_IDClienteFatt) Is Nothing OrElse CInt(Session(PageMethods.Key_IDClienteFatt)).Equals(0) Then
            Response.Redirect("~\LoginCliente.aspx?ReturnUrl=~%2fProtected%2fOrdiniClienti.aspx")
            Exit Sub
        Else
            _IDClienteFatt = CInt(Session(PageMethods.Key_IDClienteFatt))
            ' With no customer object in session, an empty one is used so that InitUI can still
            ' build the title.
            _ClienteFatt = If(Session(PageMethods.Key_ClienteFatt) Is Nothing,
                              New ClientiFatt.ClienteFatt,
                              DirectCast(Session(PageMethods.Key_ClienteFatt), ClientiFatt.ClienteFatt))
            ' Copied into ViewState so later handlers read the destination from there; -1 means
            ' all destinations.
            IDClienteFattDest = CInt(Session(PageMethods.Key_IDClienteFattDest))
            _ClienteFattDestinazione = If(Session(PageMethods.Key_ClienteFattDest) Is Nothing,
                                          New ClienteFattDestinazioni.ClienteFattDestinazione,
                                          DirectCast(Session(PageMethods.Key_ClienteFattDest), ClienteFattDestinazioni.ClienteFattDestinazione))
        End If

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------------------------------------------------------------------------------
        InitUIMsg()
        '------------------------------------------------------------------------------------------
        If Not IsPostBack Then

            InitUI()

            ' Builds the same filter as ApplicaFiltro, but only on the first request; postbacks
            ' keep it in ViewState.
            Dim strFiltro As String = String.Format("{0} = {1} And {2} = {3:D}",
                        DocVendTestate.ColName.IDClienteFatt, _IDClienteFatt,
                        DocVendTestate.ColName.CodTipo, DocVendTestata_Tipo.Ordine)
            ' filtro per cliente destinazione
            If IDClienteFattDest <> -1 Then
                strFiltro = String.Format("{0} AND {1} = {2}",
                            strFiltro,
                            DocVendTestate.ColName.IDClienteFattDest, IDClienteFattDest)
            End If
            ' GridPageNum is not set here, so NeedDataSource falls back to page 1.
            ViewState("Filtro") = strFiltro

        End If

    End Sub
    '----------------------------------------------------------------------------------------------------

End Class
