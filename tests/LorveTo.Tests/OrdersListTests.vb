' Jobs 3 to 5: the orders list of Protected/OrdiniClienti.aspx, and the orders it opens.
Public Class OrdersListTests

    Private Shared Function OrderIDs(where As String, ParamArray values() As Object) As List(Of String)
        Return Db.Table("SELECT t.IDDocVendTestata FROM DocVendTestate t WHERE t.CodTipo = 2 AND " & where &
                        " ORDER BY t.Data DESC, t.Numero DESC", values).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToList()
    End Function

    Public Shared Sub CustomerSeesItsOrdersNewestFirstPageByPage()
        Dim expected = OrderIDs("t.IDClienteFatt = @p0", 1)
        ' More than ten orders are needed, or page 2 would be empty and prove nothing.
        Check(expected.Count > 10, "the sample customer has more orders than one page")
        Dim b = Site.Login("C001", "bar001")
        Check(b.GridKeys("rgOrdini").SequenceEqual(expected.Take(10)), "page 1 holds the ten newest orders")
        Check(b.Html.Contains(Db.Text(10000111, 1)), "destination column shown to a customer with destinations")
        ' A postback on the grid with argument Page$1 must bring expected rows 11 to 20.
        b.Post(New Dictionary(Of String, String), b.Field("rgOrdini"), "Page$1")
        Check(b.GridKeys("rgOrdini").SequenceEqual(expected.Skip(10).Take(10)), "page 2 holds the next orders")
    End Sub

    Public Shared Sub NewOrderForAChosenDestinationIsStoredWithIt()
        Dim b = Site.Login("C001", "bar001")
        ' The destinations window lists destinations 1 and 2 by their keys.
        Check(b.GridKeys("rgDestinazioni").SequenceEqual({"1", "2"}), "the destinations window lists the customer's destinations")
        ' The destination is chosen by the IDClienteFattDest query value.
        b.Get("Protected/OrdineCliente.aspx?IDClienteFattDest=2")
        Check(b.Html.Contains("(Bar Centrale Stazione)"), "the title names the destination")
        Toolbar(b, "Save", Edits(b, "1", "Quantita", "1"))
        Dim id = b.Form()(b.Field("hfIDDocVendTestata"))
        Check(CInt(Db.Scalar("SELECT t.IDClienteFattDest FROM DocVendTestate t WHERE t.IDDocVendTestata = @p0", id)) = 2, "the order is stored for it")
        ' A separate Browser, with its own cookies, logs in as another customer and must be
        ' refused destination 2.
        Dim other = Site.Login("C002", "green002")
        other.Get("Protected/OrdineCliente.aspx?IDClienteFattDest=2")
        Check(other.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), "another customer's destination leads back to the list")
    End Sub

    ''' <summary>
    ''' Order 16 is asked for before login and must open after SignIn with its own title, number and
    ''' date.
    ''' </summary>
    Public Shared Sub ProvisionalOrderOpensEditableWithItsRows()
        Dim b As New Browser
        b.Get("Protected/OrdineCliente.aspx?ID=16")
        SignIn(b, "C001", "bar001")
        Check(b.Html.Contains(String.Format(Db.Text(10000096, 1), 16, "14/11/2026")), "after login, the title of the order asked for")
        Dim grid = b.Field("rgOrdine"), f = b.Form()
        ' Grid fields are named grid$b$<IDArt>$<column>; the stored rows of order 16 must show 6
        ' pieces of article 1 and 0.75 of article 5.
        Check(f($"{grid}$b$1$Quantita") = "6" AndAlso f($"{grid}$b$5$QtaMisura") = "0.75" AndAlso f(b.Field("hfEnableEdit")) = "1",
              "its stored rows, editable")
        ' Opening the form with no ID right after, without Close, must start again from the guide
        ' with quantity 0.
        b.Get("Protected/OrdineCliente.aspx")
        Check(b.Form()($"{grid}$b$1$Quantita") = "0", "a new order opened after it, without Close, starts from the guide")
        Dim other = Site.Login("C002", "green002")
        other.Get("Protected/OrdineCliente.aspx?ID=16")
        Check(other.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), "another customer's order leads back to the list")
        b.Get("Protected/OrdiniClienti.aspx")
        ' The list page carries the warning for Edit with no row selected in a hidden field.
        Check(b.Form()("hfMsg_WarnSelOrdineEdit") = Db.Text(20000047, 1), "the warning for Edit with no row")
        ' Fetching the login page ends the session, so the list afterwards must send back to
        ' login.
        b.Get("LoginCliente.aspx")
        b.Get("Protected/OrdiniClienti.aspx")
        Check(b.Url.AbsolutePath.EndsWith("/LoginCliente.aspx"), "after Close's login page the list asks for login again")
    End Sub

    Public Shared Sub DestinationLoginSeesOnlyItsOrders()
        Dim b As New Browser
        b.Get("Protected/OrdiniClienti.aspx")
        ' With no session, the list redirects to the login page and passes a ReturnUrl in the
        ' query.
        Check(b.Url.AbsolutePath.EndsWith("/LoginCliente.aspx") AndAlso b.Url.Query.Contains("ReturnUrl"), "no session: login with ReturnUrl")
        SignIn(b, "C001-D01", "duomo01")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), "back to the list after login")
        ' The first page must hold only destination 1's ten newest orders, in the same order as
        ' OrderIDs.
        Check(b.GridKeys("rgOrdini").SequenceEqual(OrderIDs("t.IDClienteFattDest = @p0", 1).Take(10)), "only the destination's orders")
        Check(Not b.Html.Contains(Db.Text(10000111, 1)), "no destination column for a destination login")
        Check(b.GridKeys("rgDestinazioni").Count = 0, "no destinations to choose")
    End Sub

End Class
