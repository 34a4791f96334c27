' Jobs 6 to 10 and 12: the order form Protected/OrdineCliente.aspx, its batch edit, filters, Save, Confirm and Close.
Public Class OrderFormTests

    ''' <summary>The order guide the procedure gives a customer's new order, by IDArt.</summary>
    Private Shared Function Guide(idClienteFatt As Integer) As Dictionary(Of String, DataRow)
        ' Takes the customer's assortment, price cluster, price code and discount, and runs the
        ' stored procedure with -1 as its first argument. Rows are keyed by IDArt as a string so
        ' they compare with the grid's data-key values. An unknown customer fails at Rows(0).
        Dim c = Db.Table("SELECT * FROM ClientiFatt c WHERE c.IDClienteFatt = @p0", idClienteFatt).Rows(0)
        Return Db.Table("CALL uspPortaleB2B_GetGuidaOrdineClienteFatt(-1, @p0, @p1, @p2, @p3)", c("IDAssortimentoArt"), c("IDClusterPrezzi"),
                        c("CodPrezzo"), c("ScontoPerc")).Rows.Cast(Of DataRow)().ToDictionary(Function(r) r("IDArt").ToString())
    End Function

    ''' <summary>
    ''' Formats the Italian text of the code with one argument, such as a date or an article line,
    ''' and looks for it in the page.
    ''' </summary>
    Private Shared Function Shows(b As Browser, code As Integer, arg As String) As Boolean
        Return b.Html.Contains(String.Format(Db.Text(code, 1), arg))
    End Function

    ''' <summary>
    ''' The form is opened before login and must come back after SignIn; this is the path a
    ''' ReturnUrl gives.
    ''' </summary>
    Public Shared Sub NewOrderIsSavedWithItsRowsAndConfirmed()
        Dim guide = OrderFormTests.Guide(2)
        Dim b As New Browser("en-GB")
        b.Get("Protected/OrdineCliente.aspx")
        SignIn(b, "C002", "green002")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdineCliente.aspx"), "login leads back to the order form")
        Check(b.GridKeys("rgOrdine").SequenceEqual(guide.Keys), "the guide of the customer's articles")
        ' Edits articles 1, 5 and 6, adding a note on article 1, and posts with the Save button.
        Toolbar(b, "Save", Edits(b, "1", "Quantita", "2", "1", "Nota", "urgent", "5", "QtaMisura", "1.2", "6", "QtaMisura", "2.5"))
        Check(b.Html.Contains("Ordine Salvato.") AndAlso b.Html.Contains("Images/Dialogs/Info48.png"), "saved dialog")
        ' The saved order's ID is read back from the hidden field of the page that Save returns.
        Dim id = CLng(b.Form()(b.Field("hfIDDocVendTestata")))
        Dim head = Db.Table("SELECT * FROM DocVendTestate t WHERE t.IDDocVendTestata = @p0", id).Rows(0)
        ' The English title carries the stored number and today's date as dd/MM/yyyy.
        Check(b.Html.Contains(String.Format(Db.Text(10000096, 2), head("Numero"), Date.Today.ToString("dd/MM/yyyy"))), "title with the new number")

        ' ART001: 2 packs of 6 pieces at the discounted price; ART005: by measure, counted in pieces, 1.2 kg of one
        ' piece with no pieces given; ART006: sold by measure only, 2.5 kg make one piece.
        Dim expected = {(Art:="1", Qty:=2, Misura:=0D, Amount:=CDec(guide("1")("PrezzoVendNetto")) * 12),
                        (Art:="5", Qty:=0, Misura:=1.2D, Amount:=CDec(guide("5")("PrezzoVendNetto")) * 1.2D),
                        (Art:="6", Qty:=1, Misura:=2.5D, Amount:=CDec(guide("6")("PrezzoVendNetto")) * 2.5D)}
        ' Ordered by IDArt, so row i lines up with expected(i): articles 1, 5, 6.
        Dim rows = Db.Table("SELECT * FROM DocVendRighe r WHERE r.IDDocVendTestata = @p0 ORDER BY r.IDArt", id).Rows
        Check(rows.Count = 3, "three rows stored")
        Dim tax = 0D
        For i = 0 To 2
            Dim e = expected(i), r = rows(i)
            ' Amounts are compared after rounding both sides to cents.
            Check(r("IDArt").ToString() = e.Art AndAlso CInt(r("Quantita")) = e.Qty AndAlso CDec(r("QtaMisura")) = e.Misura AndAlso
                  Math.Round(CDec(r("Imponibile")), 2) = Math.Round(e.Amount, 2), $"row of article {e.Art}")
            ' Tax is rounded per row: an amount of 10.00 at a rate of 22 gives 12.20 - 10.00 =
            ' 2.20. The header total must equal the sum of these rounded rows.
            tax += Math.Round(e.Amount * (1 + CDec(guide(e.Art)("AliquotaIVA")) / 100), 2) - e.Amount
        Next
        ' Row 0 is article 1, where the note was typed.
        Check(rows(0)("Nota").ToString() = "urgent", "note stored")
        Check(Math.Round(CDec(head("Imponibile")), 2) = Math.Round(expected.Sum(Function(e) e.Amount), 2) AndAlso
              Math.Round(CDec(head("Imposta")), 2) = Math.Round(tax, 2), "header totals")

        ' Confirm must go back to the list, set state 2, and make the order open with hfEnableEdit
        ' "0".
        Toolbar(b, "Confirm")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), "back to the list after Confirm")
        Check(CInt(Db.Scalar("SELECT t.CodStato FROM DocVendTestate t WHERE t.IDDocVendTestata = @p0", id)) = 2, "order confirmed")
        b.Get($"Protected/OrdineCliente.aspx?ID={id}")
        Check(b.Form()(b.Field("hfEnableEdit")) = "0", "a confirmed order opens read-only")
    End Sub

    Public Shared Sub ConfirmRefusesEarlyDateShortStockAndUnsellableArticles()
        ' Builds the list line the message shows, code "ART00" plus the ID and the stored
        ' description; it is used here for articles 7 and 8.
        Dim art = Function(id As Integer) $"<li>ART00{id} - {Db.Scalar("SELECT a.Descrizione FROM Articoli a WHERE a.IDArt = @p0", id)}</li>"
        Dim b = Site.Login("C001", "bar001")
        b.Get("Protected/OrdineCliente.aspx")
        Dim changes = Edits(b, "7", "Quantita", "1", "8", "Quantita", "1")
        ' A delivery date of today is posted in ISO form; the refusal must name tomorrow in
        ' dd/MM/yyyy.
        changes("rdpDataConsegna") = Date.Today.ToString("yyyy-MM-dd")
        Toolbar(b, "Confirm", changes)
        Check(Shows(b, 20000050, Date.Today.AddDays(1).ToString("dd/MM/yyyy")), "a delivery date before tomorrow is refused")

        ' Two days ahead passes the date rule, so the refusal left is the stock of article 7.
        Toolbar(b, "Confirm", New Dictionary(Of String, String) From {{"rdpDataConsegna", Date.Today.AddDays(2).ToString("yyyy-MM-dd")}})
        Check(Shows(b, 20000049, art(7)), "ART007 is short of stock")
        ' The Finally makes article 8 sellable again whatever happens in between, so later tests
        ' find the sample data as loaded.
        Try
            Db.Scalar("UPDATE Articoli a SET a.FLVendibile = 0 WHERE a.IDArt = 8")
            ' Article 7 is set back to 0, so the stock refusal no longer applies and the refusal
            ' left is the one for unsellable article 8.
            Toolbar(b, "Confirm", Edits(b, "7", "Quantita", "0"))
            Check(Shows(b, 20000051, art(8)), "ART008 is no longer sellable")
            Check(Not b.GridKeys("rgOrdine").Contains("8"), "the guide is reloaded without it")
        Finally
            Db.Scalar("UPDATE Articoli a SET a.FLVendibile = 1 WHERE a.IDArt = 8")
        End Try
    End Sub

    ''' <summary>
    ''' INSERT IGNORE lets the test run again when the customer already exists.
    ''' </summary>
    Public Shared Sub CloseReturnsToTheListAndDropsTheTemporaryData()
        ' A customer whose ID has five digits, as an ERP with many customers gives.
        Db.Scalar("INSERT IGNORE INTO ClientiFatt (IDClienteFatt, Codice, RagioneSociale, IDAssortimentoArt, IDClusterPrezzi, CodPrezzo, " &
                  "PortaleB2B_FLEnable, PortaleB2B_Password, PortaleB2B_CodLingua) VALUES (10001, 'C10001', 'Bar Nuovo', 1, 1, 1, 1, 'nuovo10001', 1)")
        Dim b = Site.Login("C10001", "nuovo10001")
        b.Get("Protected/OrdineCliente.aspx")
        ' The hidden field holds the message with its line feeds turned into <br>.
        Check(b.Form()("hfMsg_WarnOrdineModificheNonSalvate") = Db.Text(20000048, 1).Replace(vbLf, "<br>"), "the question asked before losing edits")
        ' The temporary file is named after the form's hfIDOrdineTMP and must exist while the form
        ' is open and be gone after Close.
        Dim tmp = IO.Path.Combine(Site.Root, "src", "Tmp", $"Ordine_{b.Form()(b.Field("hfIDOrdineTMP"))}.xml")
        Check(IO.File.Exists(tmp), "the order's temporary data")
        Toolbar(b, "Close")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), "back to the list")
        Check(Not IO.File.Exists(tmp), "Close drops the temporary data")
    End Sub

    ''' <summary>
    ''' The category list is posted as the event target, together with the grid's filter value
    ''' ($fv$) and filter function ($ff$) for the category column. The grid must then show the
    ''' guide's articles of that category, in guide order.
    ''' </summary>
    Public Shared Sub CategoryFilterCascadesAndClears()
        Dim all = OrderFormTests.Guide(1)
        Dim b = Site.Login("C001", "bar001")
        b.Get("Protected/OrdineCliente.aspx")
        Dim grid = b.Field("rgOrdine"), category = b.Field("ddlToolBarFilterCategoria")
        b.Post(New Dictionary(Of String, String) From {{category, "3"}, {$"{grid}$fv$DescrCategoria", "Salumi e formaggi"},
                                                       {$"{grid}$ff$DescrCategoria", "EqualTo"}}, category)
        Check(b.GridKeys("rgOrdine").SequenceEqual(all.Keys.Where(Function(k) all(k)("DescrCategoria").ToString() = "Salumi e formaggi")),
              "only the category's articles")
        ' The class list must be enabled and hold a class of this category but not one of another.
        Dim classes = Regex.Match(b.Html, "<select[^>]*name=""[^""]*ddlToolBarFilterClasse""[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Check(classes.Success AndAlso Not classes.Value.Contains("disabled") AndAlso classes.Groups(1).Value.Contains(">Formaggi<") AndAlso
              Not classes.Groups(1).Value.Contains(">Acque<"), "the class list holds the category's classes")
        ' Posting with the clear button as target and no changes must bring back every guide
        ' article.
        b.Post(New Dictionary(Of String, String), b.Field("ribFilterClear"))
        Check(b.GridKeys("rgOrdine").SequenceEqual(all.Keys), "clear shows every article again")
    End Sub

End Class
