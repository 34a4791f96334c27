Imports System.Globalization
Imports System.Web
Imports Sydadex
Imports Telerik.Web.UI

''' <summary>
''' Code-behind of the customer order page. Page_Init loads the logged-in customer from Session.
''' Page_Load fills the header, the per-page keys and the filters on the first request. The grid
''' edits a cached DataTable that lives in Session and in an XML file. Save writes the header and
''' rows, Confirm runs the confirmation procedure, Print exports a PDF and Close discards the cache.
''' State that must survive postbacks is kept in hidden fields and ViewState, not in fields.
''' </summary>
Public Class OrdineCliente
    Inherits System.Web.UI.Page

#Region "Private"
    ''' <summary>
    ''' Name/value pair passed to FastReport's SetParameterValue by ShowReport, one call per
    ''' element.
    ''' </summary>
    Private Structure ReportParam
        Public Name As String
        Public Value As Object

        Public Sub New(Name As String, Value As Object)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Structure

    ''' <summary>
    ''' Shared helper for configuration, language and localized strings, used throughout the page.
    ''' </summary>
    Private ReadOnly _PageMethods As New PageMethods

    ''' <summary>
    ''' Set from Session in Page_Init on every request, so it is valid in every later handler; it is
    ''' compared with the owner of any document or destination the page opens.
    ''' </summary>
    Private _IDClienteFatt As Integer


    ''' <summary>
    ''' Customer record taken from Session in Page_Init; it supplies the pricing parameters for the
    ''' guide procedure and the customer fields copied into a new header.
    ''' </summary>
    Private _ClienteFatt As Anag.ClientiFatt.ClienteFatt

    ''' <summary>
    ''' Chooses the icon ShowDialog puts beside the message.
    ''' </summary>
    Private Enum MsgType
        Info
        [Error]
        Warning
    End Enum
#End Region

#Region "Public"

    ''' <summary>
    ''' Key of this page instance's cached order table; it is kept in a hidden field so it survives
    ''' postbacks. The getter parses the field, so it needs Page_Load to have set it on the first
    ''' request.
    ''' </summary>
    Public Property IDOrdineTMP As Decimal
        Get
            Return Decimal.Parse(hfIDOrdineTMP.Value)
        End Get
        Set(ByVal value As Decimal)
            hfIDOrdineTMP.Value = value.ToString
        End Set
    End Property


    ''' <summary>
    ''' Id of the sales document header. It is -1 until Save inserts a header and stores the new id
    ''' here, so later saves update that header instead of inserting again.
    ''' </summary>
    Public Property IDDocVendTestata As Long
        Get
            Return Long.Parse(hfIDDocVendTestata.Value)
        End Get
        Set(ByVal value As Long)
            hfIDDocVendTestata.Value = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Stored as "1"/"0" in a hidden field. When true, CalcolaImponibileRiga treats each unit as
    ''' one piece, and PreRender hides the PezziImballo column.
    ''' </summary>
    Public Property EnableOrdiniPezzi As Boolean
        Get
            Return hfEnableOrdiniPezzi.Value = "1"
        End Get
        Set(value As Boolean)
            hfEnableOrdiniPezzi.Value = If(value, "1", "0")
        End Set
    End Property

    ''' <summary>
    ''' Delivery destination id, -1 meaning the customer's own address; set by GetClienteFattDest
    ''' and read by Save to pick the destination address fields.
    ''' </summary>
    Public Property IDClienteFattDestinazione As Integer
        Get
            Return Integer.Parse(hfIDClienteFattDest.Value)
        End Get
        Set(ByVal value As Integer)
            hfIDClienteFattDest.Value = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Destination record kept in ViewState, so its type must be serializable. When nothing is
    ''' stored yet, the getter returns a new empty instance rather than Nothing.
    ''' </summary>
    Public Property ClienteFattDestinazione As Anag.ClienteFattDestinazioni.ClienteFattDestinazione
        Get
            Dim ret As Object = ViewState("ClienteFattDest")
            If (ret Is Nothing) Then Return New Anag.ClienteFattDestinazioni.ClienteFattDestinazione
            Return DirectCast(ret, Anag.ClienteFattDestinazioni.ClienteFattDestinazione)
        End Get
        Set(value As Anag.ClienteFattDestinazioni.ClienteFattDestinazione)
            ViewState("ClienteFattDest") = value
        End Set
    End Property

#End Region

#Region "UI Setup Methods"
    ''' <summary>
    ''' Binds the department filter to the rows matching "IDPV = -1", sorted by Descrizione, with
    ''' IDRepProd as value.
    ''' </summary>
    Private Sub FillDropDownToolBarFilterReparto()
        Using rp As New Anag.RepartiProd(My.Settings.DBParams)
            Dim Fields() As String = {"IDRepProd", "Codice", "Descrizione"}
            Dim Conditions As String = "IDPV = -1"

            ddlToolBarFilterReparto.DataValueField = "IDRepProd"
            ddlToolBarFilterReparto.DataTextField = "Descrizione"
            ddlToolBarFilterReparto.DataSource = rp.ItemList(Fields, Conditions, "Descrizione", Nothing, Nothing)
            ddlToolBarFilterReparto.DataBind()
        End Using
    End Sub

    ''' <summary>
    ''' Binds the category filter to all categories, without a condition, sorted by Descrizione;
    ''' changing it cascades into the class and subclass lists.
    ''' </summary>
    Private Sub FillDropDownToolBarFilterCategoria()
        Using c As New Anag.Categorie(My.Settings.DBParams)
            Dim Fields() As String = {"IDCategoria", "Codice", "Descrizione"}
            ddlToolBarFilterCategoria.DataValueField = "IDCategoria"
            ddlToolBarFilterCategoria.DataTextField = "Descrizione"
            ddlToolBarFilterCategoria.DataSource = c.ItemList(Fields, Nothing, "Descrizione", Nothing, Nothing)
            ddlToolBarFilterCategoria.DataBind()
        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds the class list for the chosen category. An empty or non-numeric selection becomes
    ''' -1, so the query still gets a well-formed condition.
    ''' </summary>
    Private Sub ddlToolBarFilterCategoria_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles ddlToolBarFilterCategoria.SelectedIndexChanged
        Dim Fields() As String = {"IDClasse", "Codice", "Descrizione"}

        Using c As New Anag.Classi(My.Settings.DBParams)
            Dim IDCategoria As Integer
            If Not Integer.TryParse(ddlToolBarFilterCategoria.SelectedValue, IDCategoria) Then IDCategoria = -1
            Dim Conditions As String = String.Format("IDCategoria = {0}", IDCategoria)

            ddlToolBarFilterClasse.DataValueField = "IDClasse"
            ddlToolBarFilterClasse.DataTextField = "Descrizione"
            ddlToolBarFilterClasse.DataSource = c.ItemList(Fields, Conditions, "Descrizione", Nothing, Nothing)
            ddlToolBarFilterClasse.DataBind()

            ' The subclass list depends on the class, so it is emptied and disabled until a class
            ' is picked again.
            ddlToolBarFilterSottoClasse.Items.Clear()
            ddlToolBarFilterSottoClasse.SelectedValue = Nothing
            ddlToolBarFilterSottoClasse.Text = String.Empty
            ddlToolBarFilterSottoClasse.Enabled = False


            ddlToolBarFilterClasse.SelectedValue = Nothing
            ddlToolBarFilterClasse.Text = String.Empty
            ' Enabled only if the category actually has classes, so an empty list cannot be
            ' opened.
            ddlToolBarFilterClasse.Enabled = (ddlToolBarFilterClasse.Items.Count <> 0)
        End Using
    End Sub

    ''' <summary>
    ''' Second level of the cascade: it loads the subclasses of the chosen class, using -1 when the
    ''' selection is not a number, and clears any previous subclass choice.
    ''' </summary>
    Private Sub ddlToolBarFilterClasse_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles ddlToolBarFilterClasse.SelectedIndexChanged
        Dim Fields() As String = {"IDSottoClasse", "Codice", "Descrizione"}

        Using sc As New Anag.SottoClassi(My.Settings.DBParams)
            Dim IDClasse As Integer
            If Not Integer.TryParse(ddlToolBarFilterClasse.SelectedValue, IDClasse) Then IDClasse = -1
            Dim Conditions As String = String.Format("IDClasse = {0}", IDClasse)

            ddlToolBarFilterSottoClasse.DataValueField = "IDSottoClasse"
            ddlToolBarFilterSottoClasse.DataTextField = "Descrizione"
            ddlToolBarFilterSottoClasse.DataSource = sc.ItemList(Fields, Conditions, "Descrizione", Nothing, Nothing)
            ddlToolBarFilterSottoClasse.DataBind()

            ddlToolBarFilterSottoClasse.SelectedValue = Nothing
            ddlToolBarFilterSottoClasse.Text = String.Empty
            ' As with classes, the list is disabled when the chosen class has no subclasses.
            ddlToolBarFilterSottoClasse.Enabled = (ddlToolBarFilterSottoClasse.Items.Count <> 0)

        End Using
    End Sub
#End Region

#Region "rgOrdine Methods"
    ''' <summary>
    ''' Order grid data, cached per IDOrdineTMP in two places: Session first, then
    ''' ~/Tmp/Ordine_&lt;IDOrdineTMP&gt;.xml as a fallback that is read back into Session. It
    ''' returns Nothing when neither exists, which makes NeedDataSource query the database.
    ''' </summary>
    Public Property DataTableOrdine As DataTable
        Get
            Dim ret As DataTable = Nothing

            If Session($"dtOrdine_{IDOrdineTMP}") Is Nothing Then
                ' MapPath gets forward slashes, so the backslash-written virtual path is
                ' normalized first.
                Dim fn As String = Me.Server.MapPath(String.Format("~\Tmp\Ordine_{0}.xml", IDOrdineTMP).Replace("\"c, "/"c))
                If System.IO.File.Exists(fn) Then
                    ret = New DataTable
                    ret.ReadXml(fn)
                    Session($"dtOrdine_{IDOrdineTMP}") = ret
                End If
            Else
                ret = DirectCast(Session($"dtOrdine_{IDOrdineTMP}"), DataTable)
            End If

            Return ret
        End Get
        Set(ByVal value As DataTable)
            ' Assigning Nothing clears the Session entry and deletes the file, so the next read
            ' goes back to the database; that is how Close and Confirm force a reload.
            Session($"dtOrdine_{IDOrdineTMP}") = value
            Dim fn As String = Me.Server.MapPath(String.Format("~\Tmp\Ordine_{0}.xml", IDOrdineTMP).Replace("\"c, "/"c))
            If System.IO.File.Exists(fn) Then
                System.IO.File.Delete(fn)
            End If
            If value IsNot Nothing Then
                ' Written with its schema, so ReadXml into an empty DataTable in the getter can
                ' rebuild the columns and their types.
                value.WriteXml(fn, XmlWriteMode.WriteSchema)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs whenever the grid needs data, including after each Rebind. Only when no cached table
    ''' exists does it call the guide procedure with the header id and the customer's assortment,
    ''' price cluster, price code and discount, and then cache the result.
    ''' </summary>
    Private Sub rgOrdine_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rgOrdine.NeedDataSource
        Dim dt As DataTable = Me.DataTableOrdine

        If dt Is Nothing Then
            Dim mssql As New DB.SqlServer.MSSqlServer
            Using cn = mssql.OpenDBConn(My.Settings.DBParams, 400, 120)
                Dim storedProc = New DB.SqlServer.MSSqlServer.SqlDBStoredProc("uspPortaleB2B_GetGuidaOrdineClienteFatt", Nothing, Nothing)
                storedProc.ParamNames = {"@IDDocVendTestata", "@IDAssortimentoArt", "@IDClusterPrezzi", "@CodPrezzo", "@ScontoPerc"}
                storedProc.ParamValues = New Object() {Me.IDDocVendTestata, Me._ClienteFatt.IDAssortimentoArt, Me._ClienteFatt.IDClusterPrezzi, Me._ClienteFatt.CodPrezzo, Me._ClienteFatt.ScontoPerc}

                dt = mssql.GetDataTable(storedProc, cn, Nothing, Nothing, True, Nothing)
                ' DataTable.WriteXml with a schema needs a table name, so one is set before the
                ' setter writes the file.
                dt.TableName = "Ordine"
                ' IDArt becomes the key so that BatchEditCommand can find the edited row with
                ' Rows.Find.
                dt.PrimaryKey = {dt.Columns("IDArt")}

                Me.DataTableOrdine = dt
                Me.rgOrdine.DataSource = dt
            End Using
        Else
            Me.rgOrdine.DataSource = dt
        End If
    End Sub

    ''' <summary>
    ''' Taxable amount of one row. Items sold by unit (CodTipoVendArt 1) use price × (units × pieces
    ''' per pack); the others also multiply by the measured quantity. For example, price 2.50,
    ''' Quantita 3, PezziImballo 6 gives 2.50 × 18 = 45.00. With CodTipoVendArt 2, QtaMisura 1.2 and
    ''' Quantita 1 it gives 2.50 × 1.2 × 6 = 18.00. When EnableOrdiniPezzi is on, PezziImballo
    ''' counts as 1.
    ''' </summary>
    Private Function CalcolaImponibileRiga(RigaOrdine As DataRow, Quantita As Decimal, QtaMisura As Decimal) As Decimal
        Dim CodTipoVendArt As Short = CShort(RigaOrdine("CodTipoVendArt"))
        Dim AliquotaIVA As Decimal = CDec(RigaOrdine("AliquotaIVA"))
        Dim PrezzoNetto As Decimal = CDec(RigaOrdine("PrezzoVendNetto"))
        Dim PezziImballo As Short = If(Me.EnableOrdiniPezzi, 1S, CShort(RigaOrdine("PezziImballo")))

        If CodTipoVendArt = 1 Then
            Return PrezzoNetto * (Quantita * PezziImballo)
        Else
            Return PrezzoNetto * QtaMisura * (Quantita * PezziImballo)
        End If
    End Function

    ''' <summary>
    ''' Applies the grid's batch edits to the cached table: it normalizes the quantities,
    ''' recalculates the amounts, and then stores the table through the property, which also
    ''' rewrites the XML file.
    ''' </summary>
    Private Sub rgOrdine_BatchEditCommand(sender As Object, e As GridBatchEditingEventArgs) Handles rgOrdine.BatchEditCommand
        Dim dt As DataTable = Me.DataTableOrdine

        Sydadex.Shared.Log.WriteLog(Sydadex.Shared.Log.LevelType.Aziende, Sydadex.Shared.Log.LoggerType.Log4Net, $"rgOrdine_BatchEditCommand {e.Commands.Count}", Nothing, Nothing)

        For Each command As GridBatchEditingCommand In e.Commands
            Dim newValues As Hashtable = command.NewValues
            ' Missing values count as zero; a unit quantity goes through CInt, so a fractional
            ' entry is rounded to a whole number.
            Dim Quantita As Decimal = If(newValues("Quantita") Is Nothing, 0, CInt(newValues("Quantita")))
            Dim QtaMisura As Decimal = If(newValues("QtaMisura") Is Nothing, 0D, CDec(newValues("QtaMisura")))
            Dim IDArt As Integer = Integer.Parse(command.Item("IDArt").Text)

            ' Depends on the IDArt primary key set in NeedDataSource.
            Dim dr As DataRow = dt.Rows.Find(IDArt)
            Dim QuantitaCorpo As Decimal
            Dim ImponibileRiga As Decimal
            Dim TotaleRiga As Decimal

            ' Three cases. Unit items use the entered quantity. Measured items counted by piece
            ' use it as well, except that a measure with no pieces counts as 1 piece. Other
            ' measured items count as 1 whenever a measure is entered and 0 otherwise, and that
            ' value also replaces Quantita. For example, QtaMisura 1.5 with Quantita 4 on such an
            ' item stores Quantita 1.
            If CShort(dr("CodTipoVendArt")) = 1 Then
                QuantitaCorpo = Quantita
            ElseIf CBool(dr("FLArtMovMisuraCorpo")) Then
                QuantitaCorpo = If(QtaMisura <> 0 And Quantita = 0, 1D, Quantita)
            Else
                QuantitaCorpo = If(QtaMisura <> 0, 1, 0)
                Quantita = QuantitaCorpo
            End If

            ImponibileRiga = CalcolaImponibileRiga(dr, QuantitaCorpo, QtaMisura)
            TotaleRiga = Sydadex.Shared.MathFunctions.PiuIVA(ImponibileRiga, CDec(dr("AliquotaIVA")), 2)

            dr("Nota") = If(newValues("Nota") Is Nothing, String.Empty, newValues("Nota").ToString.Trim)
            dr("Quantita") = Quantita
            dr("QtaMisura") = QtaMisura
            dr("Imponibile") = ImponibileRiga
            ' Imposta is stored as Totale minus Imponibile, so the three columns always add up
            ' even after rounding to 2 decimals in PiuIVA.
            dr("Imposta") = TotaleRiga - ImponibileRiga
            dr("Totale") = TotaleRiga
            ' Marks a row as ordered when it has any quantity; SaveRows applies the same test to
            ' pick the rows it writes.
            dr("FLOrdinato") = ((Quantita <> 0) OrElse (QtaMisura <> 0))

            Sydadex.Shared.Log.WriteLog(Sydadex.Shared.Log.LevelType.Aziende, Sydadex.Shared.Log.LoggerType.Log4Net, $"rgOrdine_BatchEditCommand: ID:{IDArt} - Qta:{Quantita} - QtaMisrua:{QtaMisura} - Totale:{TotaleRiga}", Nothing, Nothing)
        Next
        ' AcceptChanges runs before the table goes back to the cache, so the rows are saved in an
        ' unchanged state.
        dt.AcceptChanges()
        Me.DataTableOrdine = dt
    End Sub

    ''' <summary>
    ''' Hides the grid's built-in filter row; filtering still works through the filter expression
    ''' that ribFilterClear resets.
    ''' </summary>
    Private Sub rgOrdine_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rgOrdine.ItemCreated
        If TypeOf e.Item Is GridFilteringItem Then
            Dim filterItem As GridFilteringItem = TryCast(e.Item, GridFilteringItem)

            filterItem.Style("Display") = "none"
        End If
    End Sub

    Private Sub rgOrdine_PreRender(sender As Object, e As EventArgs) Handles rgOrdine.PreRender
        ' ScontoPerc is a string field on the customer; a non-empty value shows the discount and
        ' net price columns.
        Dim isManual As Boolean = Not String.IsNullOrEmpty(Me._ClienteFatt.ScontoPerc)

        Me.rgOrdine.MasterTableView.GetColumn("PezziImballo").Visible = Not Me.EnableOrdiniPezzi
        Me.rgOrdine.MasterTableView.GetColumn("ScontoPerc").Visible = isManual
        Me.rgOrdine.MasterTableView.GetColumn("PrezzoVendNetto").Visible = isManual

    End Sub

    ''' <summary>
    ''' Removes every column filter and the master filter expression; Rebind then reloads from the
    ''' cached table via NeedDataSource.
    ''' </summary>
    Private Sub ribFilterClear_Click(sender As Object, e As ImageButtonClickEventArgs) Handles ribFilterClear.Click
        For Each col As GridColumn In Me.rgOrdine.MasterTableView.RenderColumns
            col.CurrentFilterFunction = GridKnownFunction.NoFilter
            col.CurrentFilterValue = String.Empty
        Next

        Me.rgOrdine.MasterTableView.FilterExpression = String.Empty
        Me.rgOrdine.Rebind()
    End Sub
#End Region

#Region "Printing"
    ''' <summary>
    ''' Shows the message window. The text is HTML-decoded before it goes into the label, and
    ''' VisibleOnPageLoad opens the window when this response is rendered.
    ''' </summary>
    Private Sub ShowDialog(Message As String, MessageType As MsgType)
        Me.lblDlgMsg.Text = HttpUtility.HtmlDecode(Message)
        Select Case MessageType
            Case MsgType.Info
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Info48.png"
            Case MsgType.Warning
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Warning48.png"
            Case MsgType.Error
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
        End Select

        Me.rwDlgMsg.VisibleOnPageLoad = True
    End Sub

    ''' <summary>
    ''' Renders a FastReport file to a PDF under ~/RptFiles and opens it in a new browser window
    ''' through a script sent with the AJAX response. The file name comes from the current time down
    ''' to fractions of a second, encoded with Base36Encode.
    ''' </summary>
    Private Sub ShowReport(ReportFullFileName As String, ReportParams As ReportParam(), Optional NumCopie As Short = 1)
        Dim RelReportFilePath As String = String.Format("~\RptFiles\RPT{0}.pdf", Sydadex.Shared.Stringhe.Base36Encode(Long.Parse(Now.ToString("yyMMddHHmmssfffff"))))
        Dim ReportFilePath As String = Server.MapPath(RelReportFilePath.Replace("\"c, "/"c))

        Using Report As New FastReport.Report

            Report.Load(Server.MapPath(ReportFullFileName.Replace("\"c, "/"c)))
            ' Only the first connection of the report's dictionary is pointed at the application
            ' database.
            Report.Report.Dictionary.Connections(0).ConnectionString = My.Settings.DBParams.ConnString(200, 60)
            For Each p As ReportParam In ReportParams
                Report.Report.SetParameterValue(p.Name, p.Value)
            Next

            ' Export runs only when Prepare succeeds; the window.open script is added in either
            ' case.
            If Report.Prepare Then
                Report.Export(New FastReport.Export.Pdf.PDFExport, ReportFilePath)
            End If
        End Using

        Me.RadAjaxManager1.ResponseScripts.Add(String.Format("window.open('{0}');", Me.RadAjaxManager1.ResolveUrl(RelReportFilePath)))
    End Sub

    ''' <summary>
    ''' Maps a report name to its .frx file and parameters; only "Ordine" is handled, and any other
    ''' id does nothing.
    ''' </summary>
    Private Sub ShowReport(ReportID As String)
        Dim RelReportFileName As String
        Dim ReportParams() As ReportParam

        Select Case ReportID
            Case "Ordine"
                RelReportFileName = System.IO.Path.Combine(System.IO.Path.Combine("~\Reports", "Documenti"), "OrdineCliente.frx")
                ReportParams = {New ReportParam("IDDocVendTestata", Me.IDDocVendTestata)}
                ShowReport(RelReportFileName, ReportParams)

        End Select
    End Sub

#End Region

#Region "Save Methods"
    ''' <summary>
    ''' Replaces the document's rows with the ordered rows of the cached table. All existing rows
    ''' are deleted first, then each row with a unit or measured quantity is added again. A single
    ''' DocVendRiga instance is reset with SetDefault before each row.
    ''' </summary>
    Private Sub SaveRows()
        Dim item As New Doc.DocVendRighe.DocVendRiga

        Using dbt As New Doc.DocVendRighe(My.Settings.DBParams)
            dbt.ClearAllRows(Me.IDDocVendTestata)

            Dim RigheOrdine() As DataRow = Me.DataTableOrdine.Select("Quantita <> 0 OR QtaMisura <> 0")

            For Each dr As DataRow In RigheOrdine
                item.SetDefault()
                item.IDDocVendTestata = Me.IDDocVendTestata
                ' NumRiga and IDLotto are passed as -1 for every row.
                item.NumRiga = -1
                item.CodTipo = Base.Enumerati.DocVendRiga_Tipo.Standard
                item.IDArt = CInt(dr("IDArt"))
                item.IDLotto = -1
                item.Descrizione = dr("DescrArt").ToString
                item.CodAliquotaIVA = dr("CodAliquotaIVA").ToString
                item.AliquotaIVA = CDec(dr("AliquotaIVA"))
                item.Prezzo = CDec(dr("PrezzoVend"))
                item.ScontoVal = 0D
                item.ScontoPerc = dr("ScontoPerc").ToString
                item.CostoAggVal = 0D
                item.CostoAggPerc = 0D
                item.PrezzoNetto = CDec(dr("PrezzoVendNetto"))
                item.PezziImballo = CInt(dr("PezziImballo"))

                ' Maps the unit symbol, trimmed and upper-cased, to a fixed unit-of-measure id;
                ' any other symbol gets 1.
                Select Case dr("SiglaUM").ToString.ToUpper.Trim
                    Case "KG" : item.IDUnitaMisura = 4
                    Case "MT" : item.IDUnitaMisura = 7
                    Case "LT" : item.IDUnitaMisura = 5
                    Case "CT" : item.IDUnitaMisura = 10
                    Case Else : item.IDUnitaMisura = 1
                End Select

                item.Quantita = CInt(dr("Quantita"))
                item.QtaMisura = CDec(dr("QtaMisura"))
                ' The same rule as BatchEditCommand, applied again for measured items not counted
                ' by piece. A measure with no units becomes 1 unit, and units with no measure
                ' become 0. In the second case the check below then skips the row.
                If CShort(dr("CodTipoVendArt")) <> 1 AndAlso CBool(dr("FLArtMovMisuraCorpo")) = False Then
                    If item.QtaMisura <> 0 AndAlso item.Quantita = 0 Then
                        item.Quantita = 1
                    ElseIf item.QtaMisura = 0 AndAlso item.Quantita <> 0 Then
                        item.Quantita = 0
                    End If
                End If
                item.Imponibile = CDec(dr("Imponibile"))
                item.Imposta = CDec(dr("Imposta"))
                item.Nota = dr("Nota").ToString
                item.TipoOmaggio = Base.Enumerati.DocVendRiga_TipoOmaggio.NonApplicabile
                If item.Quantita <> 0 OrElse item.QtaMisura <> 0 Then dbt.AddItem(item)
            Next

        End Using
    End Sub

    ''' <summary>
    ''' Writes the order header, then its rows. Totals come from the cached table. A header id of -1
    ''' builds a new provisional header from the customer record; otherwise the stored header is
    ''' reloaded and only its state, delivery date and totals are changed. ShowMsg False is used by
    ''' Confirm and Print, which need the save without the dialog and rebind.
    ''' </summary>
    Private Sub Save(Optional ShowMsg As Boolean = True)
        Dim item As New Doc.DocVendTestate.DocVendTestata

        With Me.DataTableOrdine
            ' Compute returns DBNull when no row matches the filter, as with an empty order, so
            ' both totals fall back to 0.
            Dim oImponibileTot As Object = .Compute("SUM(Imponibile)", "Imponibile <> 0")
            Dim ImponibileTot As Decimal
            If (oImponibileTot Is Nothing) OrElse IsDBNull(oImponibileTot) Then
                ImponibileTot = 0D
            Else
                ImponibileTot = CDec(oImponibileTot)
            End If

            Dim oTotaleTot As Object = .Compute("SUM(Totale)", "Totale <> 0")
            Dim TotaleTot As Decimal
            If (oTotaleTot Is Nothing) OrElse IsDBNull(oTotaleTot) Then
                TotaleTot = 0D
            Else
                TotaleTot = CDec(oTotaleTot)
            End If

            ' A missing delivery date defaults to tomorrow, so DataCons always receives a value.
            If Not Me.rdpDataConsegna.SelectedDate.HasValue Then
                Me.rdpDataConsegna.SelectedDate = Now.Date.AddDays(1)
            End If

            Using dbt As New Doc.DocVendTestate(My.Settings.DBParams)
                If Me.IDDocVendTestata = -1 Then
                    item.SetDefault()
                    item.IDPV = Me._PageMethods.GetConfigurazioni(Me.Application).GetValInt32(Settings.Configurazioni.TipoConf.PortaleB2B, 2)
                    item.IDClienteFatt = Me._ClienteFatt.ID
                    item.Cliente_Nominativo = Me._ClienteFatt.RagioneSociale
                    item.Cliente_Cognome = Me._ClienteFatt.Cognome
                    item.IDVettore = -1
                    item.IDClienteFattDest = Me.IDClienteFattDestinazione
                    item.IDSchemaPagClienteFatt = -1
                    item.IDPVRitiro = -1
                    item.CodTipo = Base.Enumerati.DocVendTestata_Tipo.Ordine
                    item.CodStato = Base.Enumerati.DocVendTestata_Stato.RegistrazioneProvvisoria
                    item.CodAspettoBeni = Base.Enumerati.DocVendTestata_AspettoBeni.Normale
                    item.CodTipoPorto = Base.Enumerati.DocVendTestata_Porto.Assegnato
                    item.CodTipoTrasporto = Base.Enumerati.DocVendTestata_TipoTrasporto.Normale
                    item.DataTrasporto = #1/1/1900#
                    item.CausaleTrasporto = String.Empty
                    item.Numero = -1
                    item.Suffisso = String.Empty
                    item.Data = Now.Date
                    item.DataCons = CDate(Me.rdpDataConsegna.SelectedDate)
                    item.SubTotCostoAggVal = 0
                    item.SubTotCostoAggPerc = 0
                    item.SubTotScontoVal = 0
                    item.SubTotScontoPerc = 0
                    item.SpeseTrasportoVal = 0
                    item.SpeseTrasportoPerc = 0D
                    item.SpeseTrasportoIVA = 0
                    item.Imponibile = ImponibileTot
                    item.Imposta = TotaleTot - ImponibileTot
                    item.Acconto = 0D
                    item.Peso = 0D
                    item.NumColli = 1
                    item.CodTipoTrasporto = Base.Enumerati.DocVendTestata_TipoTrasporto.Normale
                    item.Nota = String.Empty

                    item.Cliente_PartitaIVA = Me._ClienteFatt.PartitaIVA
                    item.Cliente_CodiceFiscale = Me._ClienteFatt.CodiceFiscale
                    item.Cliente_Indirizzo = Me._ClienteFatt.Indirizzo
                    item.Cliente_Citta = Me._ClienteFatt.Citta
                    item.Cliente_CAP = Me._ClienteFatt.CAP
                    item.Cliente_Provincia = Me._ClienteFatt.Provincia
                    item.Cliente_IDNazione = Me._ClienteFatt.IDNazione
                    item.Cliente_IndirizzoEMail = Me._ClienteFatt.IndirizzoEMail
                    item.Cliente_Telefono = Me._ClienteFatt.Telefono
                    item.Cliente_FatturaPA_CodTipo = Me._ClienteFatt.FatturaPA_CodTipo
                    item.Cliente_FatturaPA_IDNazione = Me._ClienteFatt.FatturaPA_IDNazione
                    item.Cliente_FatturaPA_Codice = Me._ClienteFatt.FatturaPA_Codice
                    item.Cliente_FatturaPA_CodEsigibilitaIVA = Me._ClienteFatt.FatturaPA_EsigibilitaIVA
                    item.Cliente_FatturaPA_IndirizzoPEC = Me._ClienteFatt.FatturaPA_IndirizzoPEC

                    ' Recipient name is the company name plus a space and the surname; an empty
                    ' surname leaves a trailing space.
                    item.ClienteDest_Nominativo = $"{Me._ClienteFatt.RagioneSociale} {If(String.IsNullOrEmpty(Me._ClienteFatt.Cognome), String.Empty, Me._ClienteFatt.Cognome)}"
                    item.ClienteDest_IndirizzoEMail = Me._ClienteFatt.IndirizzoEMail
                    item.ClienteDest_Telefono = Me._ClienteFatt.Telefono

                    item.IDPrioritaOrdini = Me._ClienteFatt.IDPrioritaOrdini

                    ' -1 means no separate destination, so the customer's own address is used;
                    ' otherwise the address comes from the destination held in ViewState.
                    If Me.IDClienteFattDestinazione = -1 Then
                        item.ClienteDest_Indirizzo = Me._ClienteFatt.Indirizzo
                        item.ClienteDest_Citta = Me._ClienteFatt.Citta
                        item.ClienteDest_CAP = Me._ClienteFatt.CAP
                        item.ClienteDest_Provincia = Me._ClienteFatt.Provincia
                    Else
                        item.ClienteDest_Indirizzo = Me.ClienteFattDestinazione.Indirizzo
                        item.ClienteDest_Citta = Me.ClienteFattDestinazione.Citta
                        item.ClienteDest_CAP = Me.ClienteFattDestinazione.CAP
                        item.ClienteDest_Provincia = Me.ClienteFattDestinazione.SiglaProv
                    End If
                Else
                    item = dbt.GetItem(Me.IDDocVendTestata, Base.Enumerati.Lingua.Italiano)
                    item.CodStato = Base.Enumerati.DocVendTestata_Stato.RegistrazioneProvvisoria
                    item.DataCons = CDate(Me.rdpDataConsegna.SelectedDate)
                    item.Imponibile = ImponibileTot
                    item.Imposta = TotaleTot - ImponibileTot

                End If

                ' Insert or update is decided by the item's own ID, not by IDDocVendTestata. After
                ' AddItem the new ID goes into the hidden field, so the next Save updates the same
                ' header.
                If item.ID = -1 Then
                    dbt.AddItem(item)
                    Me.IDDocVendTestata = item.ID

                    ' The number and state text are read back after the insert so the page title
                    ' can show the new document's number and date.
                    item.Numero = dbt.GetNumero(item.ID)
                    Dim Lingua As Base.Enumerati.Lingua = Me._PageMethods.GetLinguaClienteFatt(Me.Session)
                    item.DescrStato = Me._PageMethods.InfoComuni(Lingua, Me.Session).GetOnMemoryItemDescr(55, CShort(Base.Enumerati.DocVendTestata_Stato.RegistrazioneProvvisoria))
                    Me.lblPageTitle.Text = String.Format("{0}{1}- {2} ({3})", Me._ClienteFatt.RagioneSociale,
                                                         If(String.IsNullOrEmpty(Me._ClienteFatt.Cognome), Space(1), String.Format(" {0} ", Me._ClienteFatt.Cognome)),
                                                         String.Format(Me._PageMethods.GetLocString(10000096, Lingua, Me.Session, "<br>"),
                                                                       item.Numero, item.Data.ToString(My.Settings.ShortDatePattern)),
                                                         item.DescrStato)
                Else
                    dbt.UpdItem(item)
                End If


                ' Runs after the header is saved, so that IDDocVendTestata holds a real id when
                ' the rows are cleared and written.
                Me.SaveRows()

                If ShowMsg Then
                    ShowDialog("Ordine Salvato.", MsgType.Info)
                    Me.rgOrdine.Rebind()
                End If
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Saves first, so the confirmation procedure works on the current edits. Then the delivery
    ''' date must be at least tomorrow; an earlier date shows an error formatted with tomorrow's
    ''' date and stops, leaving the order saved but unconfirmed.
    ''' </summary>
    Private Sub Confirm()
        Me.Save(False)

        If Me.rdpDataConsegna.SelectedDate Is Nothing Then
            Me.rdpDataConsegna.SelectedDate = Now.Date.AddDays(1)
        ElseIf Me.rdpDataConsegna.SelectedDate < Now.Date.AddDays(1) Then
            ShowDialog(String.Format(Me._PageMethods.GetLocString(20000050, Me._PageMethods.GetLinguaClienteFatt(Me.Session), Me.Session, "<br>"), Now.Date.AddDays(1).ToString("dd/MM/yyyy")), MsgType.Error)
            Exit Sub
        End If

        Dim mssql As New DB.SqlServer.MSSqlServer
        Dim dt As DataTable
        Using cn = mssql.OpenDBConn(My.Settings.DBParams, 400, 120)
            Dim storedProc = New DB.SqlServer.MSSqlServer.SqlDBStoredProc("uspPortaleB2B_ConfermaOrdineClienteFatt", Nothing, Nothing)
            storedProc.ParamNames = {"@IDDocVendTestata"}
            storedProc.ParamValues = New Object() {Me.IDDocVendTestata}
            dt = mssql.GetDataTable(storedProc, cn, Nothing, Nothing, True, Nothing)
        End Using

        ' An empty result from the procedure means the order was accepted, and the page closes.
        ' Rows with CodErr 1 or 2 list the problem items as HTML <li> entries inside a localized
        ' message.
        If dt.Rows.Count = 0 Then
            Me.Close()
        Else
            Dim Msg As String = String.Empty
            Dim listMsg As New Collections.ObjectModel.Collection(Of String)
            'Gestione Esaurimento
            Dim rows() As DataRow = dt.Select("CodErr = 1")
            If rows.Count > 0 Then
                For Each dr As DataRow In rows
                    listMsg.Add($"<li>{dr("Codice")} - {dr("Descrizione")}</li>")
                Next
                Msg = Me._PageMethods.GetLocString(20000049, Me._PageMethods.GetLinguaClienteFatt(Me.Session), Me.Session, "<br>")
                ShowDialog(String.Format(Msg, String.Join(String.Empty, listMsg)), MsgType.Error)
                ' CodErr 1 stops here, so listMsg still holds only those items if the CodErr 2
                ' block is reached.
                Exit Sub
            End If

            'Gestione Non Vendibile
            rows = dt.Select("CodErr = 2")
            If rows.Count > 0 Then
                For Each dr As DataRow In rows
                    listMsg.Add($"<li>{dr("Codice")} - {dr("Descrizione")}</li>")
                Next
                Msg = Me._PageMethods.GetLocString(20000051, Me._PageMethods.GetLinguaClienteFatt(Me.Session), Me.Session, "<br>")
                ShowDialog(String.Format(Msg, String.Join(String.Empty, listMsg)), MsgType.Error)

                'Reload the order form without the unavailable items
                Me.DataTableOrdine = Nothing
                ' Clearing the cache makes NeedDataSource run the guide procedure again on this
                ' Rebind.
                Me.rgOrdine.Rebind()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Discards the cache before resetting IDOrdineTMP, because the property setter builds its
    ''' Session key and file name from the current IDOrdineTMP; reversing the order would leave the
    ''' real cache behind.
    ''' </summary>
    Private Sub Close()
        Me.DataTableOrdine = Nothing
        Me.IDOrdineTMP = 0
        Response.Redirect("OrdiniClienti.aspx")
    End Sub
#End Region

#Region "Toolbar"
    Private Sub rtbMain_ButtonClick(sender As Object, e As RadToolBarEventArgs) Handles rtbMain.ButtonClick
        Select Case e.Item.Value
            Case "Save"
                Me.Save()
            Case "Confirm"
                Me.Confirm()
            Case "Print"
                ' Saves first only when the order is still editable, so the printed document
                ' matches the grid without altering confirmed orders.
                If Me.rtbMain.Items.FindItemByValue("Save").Enabled Then Me.Save(False)
                Me.ShowReport("Ordine")
            Case "Close"
                Me.Close()
        End Select

    End Sub
#End Region

#Region "Init"
    ''' <summary>
    ''' Loads the destination for an id, -1 giving a defaulted record. It stores both the id and the
    ''' record on the page, because Save later reads them from the hidden field and ViewState.
    ''' </summary>
    Private Function GetClienteFattDest(IDClienteFattDest As Integer) As Anag.ClienteFattDestinazioni.ClienteFattDestinazione
        Dim ret As New Anag.ClienteFattDestinazioni.ClienteFattDestinazione

        Me.IDClienteFattDestinazione = IDClienteFattDest

        If IDClienteFattDest = -1 Then
            ret.SetDefault()
            Me.ClienteFattDestinazione = New Anag.ClienteFattDestinazioni.ClienteFattDestinazione
        Else
            Using CFD As New Anag.ClienteFattDestinazioni(My.Settings.DBParams)
                ret = CFD.GetItem(IDClienteFattDest)
            End Using
            Me.ClienteFattDestinazione = ret
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Runs on every request, postbacks included, because hidden fields registered with
    ''' ClientScript are not kept between requests.
    ''' </summary>
    Private Sub InitUIMsg()
        Dim Lingua As Sydadex.Base.Enumerati.Lingua = Me._PageMethods.GetLinguaClienteFatt(Me.Session)
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_WarnOrdineModificheNonSalvate", Me._PageMethods.GetLocString(20000048, Lingua, Me.Session, "<br>"))
    End Sub

    ''' <summary>
    ''' Localizes the toolbar, the filter labels, the grid headers and the dialog buttons for the
    ''' customer's language; German uses the en-GB culture for the grid, any other language it-IT.
    ''' </summary>
    Private Sub InitUI()
        Dim Lingua As Sydadex.Base.Enumerati.Lingua = Me._PageMethods.GetLinguaClienteFatt(Me.Session)
        Dim tbItems As RadToolBarItemCollection = Me.rtbMain.Items

        tbItems.FindItemByValue("Save").Text = Me._PageMethods.GetLocString(10000037, Lingua, Me.Session, "<br>")
        tbItems.FindItemByValue("Confirm").Text = Me._PageMethods.GetLocString(10000003, Lingua, Me.Session, "<br>")
        tbItems.FindItemByValue("Print").Text = Me._PageMethods.GetLocString(10000097, Lingua, Me.Session, "<br>")
        tbItems.FindItemByValue("Close").Text = Me._PageMethods.GetLocString(10000019, Lingua, Me.Session, "<br>")

        Me.rpbFiltro.FindItemByValue("Filter").Text = Me._PageMethods.GetLocString(10000014, Lingua, Me.Session, "<br>")

        If Lingua = Base.Enumerati.Lingua.Tedesco Then
            Me.rgOrdine.Culture = New CultureInfo("en-GB")
        Else
            Me.rgOrdine.Culture = New CultureInfo("it-IT")
        End If

        With Me.rgOrdine.MasterTableView

            .GetColumn("CodArt").HeaderText = Me._PageMethods.GetLocString(10000004, Lingua, Me.Session, "<br>")
            .GetColumn("DescrArt").HeaderText = Me._PageMethods.GetLocString(10000071, Lingua, Me.Session, "<br>")
            .GetColumn("QuantitaGiac").HeaderText = Me._PageMethods.GetLocString(10000113, Lingua, Me.Session, "<br>")
            .GetColumn("QtaMisuraGiac").HeaderText = Me._PageMethods.GetLocString(10000114, Lingua, Me.Session, "<br>")
            .GetColumn("AliquotaIVA").HeaderText = Me._PageMethods.GetLocString(10000098, Lingua, Me.Session, "<br>")
            .GetColumn("PezziImballo").HeaderText = Me._PageMethods.GetLocString(10000099, Lingua, Me.Session, "<br>")
            .GetColumn("PrezzoVend").HeaderText = Me._PageMethods.GetLocString(10000100, Lingua, Me.Session, "<br>")
            .GetColumn("ScontoPerc").HeaderText = Me._PageMethods.GetLocString(10000109, Lingua, Me.Session, "<br>")
            .GetColumn("PrezzoVendNetto").HeaderText = Me._PageMethods.GetLocString(10000110, Lingua, Me.Session, "<br>")
            .GetColumn("SiglaUM").HeaderText = Me._PageMethods.GetLocString(10000101, Lingua, Me.Session, "<br>")
            .GetColumn("Quantita").HeaderText = Me._PageMethods.GetLocString(10000102, Lingua, Me.Session, "<br>")
            .GetColumn("QtaMisura").HeaderText = Me._PageMethods.GetLocString(10000103, Lingua, Me.Session, "<br>")
            .GetColumn("Imponibile").HeaderText = Me._PageMethods.GetLocString(10000091, Lingua, Me.Session, "<br>")
            .GetColumn("Imposta").HeaderText = Me._PageMethods.GetLocString(10000092, Lingua, Me.Session, "<br>")
            .GetColumn("Totale").HeaderText = Me._PageMethods.GetLocString(10000093, Lingua, Me.Session, "<br>")
            .GetColumn("Nota").HeaderText = Me._PageMethods.GetLocString(10000063, Lingua, Me.Session, "<br>")

            .GetColumn("DescrRepProd").HeaderText = Me._PageMethods.GetLocString(10000107, Lingua, Me.Session, "<br>")
            .GetColumn("DescrCategoria").HeaderText = Me._PageMethods.GetLocString(10000011, Lingua, Me.Session, "<br>")
            .GetColumn("DescrClasse").HeaderText = Me._PageMethods.GetLocString(10000104, Lingua, Me.Session, "<br>")
            .GetColumn("DescrSottoClasse").HeaderText = Me._PageMethods.GetLocString(10000105, Lingua, Me.Session, "<br>")

        End With

        Me.lbltoolBarFilterCodArt.Text = Me._PageMethods.GetLocString(10000004, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterCodCassa.Text = Me._PageMethods.GetLocString(10000106, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterDescrArt.Text = Me._PageMethods.GetLocString(10000071, Lingua, Me.Session, "<br>")
        Me.chkToolBarFilterSoloArtOrdinati.Text = Me._PageMethods.GetLocString(10000108, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterReparto.Text = Me._PageMethods.GetLocString(10000107, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterCategoria.Text = Me._PageMethods.GetLocString(10000011, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterClasse.Text = Me._PageMethods.GetLocString(10000104, Lingua, Me.Session, "<br>")
        Me.lblToolBarFilterSottoClasse.Text = Me._PageMethods.GetLocString(10000105, Lingua, Me.Session, "<br>")

        Me.lblImponibile.Text = Me._PageMethods.GetLocString(10000091, Lingua, Me.Session, "<br>")
        Me.lblImposta.Text = Me._PageMethods.GetLocString(10000092, Lingua, Me.Session, "<br>")
        Me.lblTotale.Text = Me._PageMethods.GetLocString(10000093, Lingua, Me.Session, "<br>")

        Me.rbDlgQuestionYes.Text = Me._PageMethods.GetLocString(10000069, Lingua, Me.Session, "<br>")
        Me.rbDlgQuestionNo.Text = Me._PageMethods.GetLocString(10000070, Lingua, Me.Session, "<br>")
    End Sub
#End Region

    ''' <summary>
    ''' Sends a request with no customer in Session, or customer id 0, to the login page. The
    ''' ReturnUrl carries the requested order ID, or -1 when there is none. Otherwise it loads the
    ''' customer fields that every later handler relies on.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        If Me.Session(PageMethods.Key_IDClienteFatt) Is Nothing OrElse CInt(Me.Session(PageMethods.Key_IDClienteFatt)).Equals(0) Then
            Me.Response.Redirect($"~\LoginCliente.aspx?ReturnUrl=~%2fProtected%2fOrdineCliente.aspx?ID={If(Me.Request.QueryString("ID"), "-1")}")
            Exit Sub
        End If

        Me._IDClienteFatt = CInt(Me.Session(PageMethods.Key_IDClienteFatt))
        Me._ClienteFatt = DirectCast(Me.Session(PageMethods.Key_ClienteFatt), Anag.ClientiFatt.ClienteFatt)
    End Sub

    ''' <summary>
    ''' Only the first request sets up the page. Postbacks rely on the hidden fields and ViewState
    ''' written here, so the properties that parse those fields must not be read before this block
    ''' has run once.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.InitUIMsg()

        If Not Page.IsPostBack Then
            Me.InitUI()
            Dim Lingua As Base.Enumerati.Lingua = Me._PageMethods.GetLinguaClienteFatt(Me.Session)

            ' A missing ID means a new order (-1); a non-numeric ID makes CLng throw.
            Dim IDDocVendTestata As Long = If(Me.Request.QueryString("ID") Is Nothing, -1, CLng(Me.Request.QueryString("ID")))
            Me.IDDocVendTestata = IDDocVendTestata

            Me.EnableOrdiniPezzi = Me._PageMethods.GetConfigurazioni(Me.Application).GetValBoolean(Sydadex.Settings.Configurazioni.TipoConf.PortaleB2B, 1, False)

            ' The customer id goes into the high digits and a 15-digit timestamp into the low
            ' ones, so different customers never share a key. For example, customer 7 gives 7 ×
            ' 10^15 plus the timestamp, and each page view gets its own cache key.
            Me.IDOrdineTMP = CDec(Me._IDClienteFatt) * 1000000000000000D + Long.Parse(Now.ToString("yyMMddHHmmssfff"))

            Dim RagSoc As String = $"{Me._ClienteFatt.RagioneSociale}{If(String.IsNullOrEmpty(Me._ClienteFatt.Cognome), Space(1), String.Format(" {0} ", Me._ClienteFatt.Cognome))}"
            Dim EnableEdit As Boolean
            Dim DescrClienteFattDest As String

            If IDDocVendTestata = -1 Then
                Me.lblValImponibile.Text = "0,00"
                Me.lblValImposta.Text = "0,00"
                Me.lblValTotale.Text = "0,00"

                EnableEdit = True
                Me.hfEnableEdit.Value = "1"

                Dim IDClienteFattDest As Integer = If(Me.Request.QueryString("IDClienteFattDest") Is Nothing, -1, CInt(Me.Request.QueryString("IDClienteFattDest")))
                Dim rowCFD As Anag.ClienteFattDestinazioni.ClienteFattDestinazione = Me.GetClienteFattDest(IDClienteFattDest)
                ' A destination that belongs to another customer sends the user back to the order
                ' list.
                If rowCFD.ID <> -1 AndAlso rowCFD.IDClienteFatt <> Me._IDClienteFatt Then Me.Response.Redirect("OrdiniClienti.aspx")
                DescrClienteFattDest = If(rowCFD.ID = -1, String.Empty, $" ({rowCFD.Descrizione}) ")

                Me.rdpDataConsegna.FocusedDate = Now
                Me.rdpDataConsegna.SelectedDate = Now.Date.AddDays(1)

                Me.lblPageTitle.Text = $"{RagSoc}{DescrClienteFattDest}- {Me._PageMethods.GetLocString(10000095, Lingua, Me.Session, "<br>")}"
            Else
                Using dbt As New Doc.DocVendTestate(My.Settings.DBParams)
                    Dim item As Doc.DocVendTestate.DocVendTestata = dbt.GetItem(IDDocVendTestata, Lingua)
                    ' An order owned by another customer is refused the same way; editing is
                    ' allowed only while the order is still a provisional registration.
                    If item.IDClienteFatt <> Me._IDClienteFatt Then Me.Response.Redirect("OrdiniClienti.aspx")
                    EnableEdit = (item.CodStato = Base.Enumerati.DocVendTestata_Stato.RegistrazioneProvvisoria)
                    Me.hfEnableEdit.Value = If(EnableEdit, "1", "0")

                    Me.lblValImponibile.Text = item.Imponibile.ToString("#,##0.00")
                    Me.lblValImposta.Text = item.Imposta.ToString("#,##0.00")
                    ' The total is shown as Imponibile plus Imposta, matching the way Save stores
                    ' Imposta.
                    Me.lblValTotale.Text = (item.Imponibile + item.Imposta).ToString("#,##0.00")

                    Me.rdpDataConsegna.FocusedDate = Now
                    Me.rdpDataConsegna.SelectedDate = item.DataCons
                    Me.rdpDataConsegna.Enabled = EnableEdit

                    Dim rowCFD As Anag.ClienteFattDestinazioni.ClienteFattDestinazione = Me.GetClienteFattDest(item.IDClienteFattDest)
                    DescrClienteFattDest = If(rowCFD.ID = -1, String.Empty, $" ({rowCFD.Descrizione}) ")

                    Me.lblPageTitle.Text = $"{RagSoc}{DescrClienteFattDest}- {String.Format(Me._PageMethods.GetLocString(10000096, Lingua, Me.Session, "<br>"), item.Numero, item.Data.ToString(My.Settings.ShortDatePattern))} ({item.DescrStato})"
                End Using
            End If

            With Me.rtbMain.Items
                ' Save and Confirm are disabled for orders that are no longer editable; Print's
                ' save step checks the Save button's Enabled state.
                .FindItemByValue("Save").Enabled = EnableEdit
                .FindItemByValue("Confirm").Enabled = EnableEdit
            End With

            Me.chkToolBarFilterSoloArtOrdinati.Enabled = EnableEdit

            ' Fills the department and category lists; the class and subclass lists are filled
            ' only when a category is chosen.
            Me.FillDropDownToolBarFilterReparto()
            Me.FillDropDownToolBarFilterCategoria()
        End If

    End Sub

End Class
