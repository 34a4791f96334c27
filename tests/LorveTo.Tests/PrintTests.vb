' Job 11: Print saves the order and opens the PDF of Reports/Documenti/OrdineCliente.frx.
Public Class PrintTests

    Public Shared Sub PrintOpensThePdfOfTheSavedOrder()
        Dim b = Site.Login("C001", "bar001")
        b.Get("Protected/OrdineCliente.aspx")
        ' Edits turns the triples into two Quantita cells, for grid keys 3 and 9, which ride on
        ' the Print post.
        Toolbar(b, "Print", Edits(b, "3", "Quantita", "4", "9", "Quantita", "1"))
        ' The saved order's ID comes back in this hidden field; CLng throws if it is empty.
        Dim id = CLng(b.Form()(b.Field("hfIDDocVendTestata")))
        Check(id > 0, "Print saved the new order")
        Dim pdf = Regex.Match(b.Html, "window\.open\('([^']*\.pdf)'\)")
        Check(pdf.Success, "the page opens the report")
        Dim text = b.Get(pdf.Groups(1).Value)
        Check(text.StartsWith("%PDF-"), "a PDF")
        Dim numero = Db.Scalar("SELECT t.Numero FROM DocVendTestate t WHERE t.IDDocVendTestata = @p0", id)
        ' The trailing space keeps a number such as 1 from matching "Ordine n. 12".
        Check(text.Contains($"Ordine n. {numero} ") AndAlso text.Contains("(ART003") AndAlso text.Contains("(ART009") AndAlso
              Not text.Contains("(ART001"), "the PDF holds the order's number and rows")

        ' A lambda, so each call queries the rows again and before and after can be compared.
        Dim rows = Function() Db.Table("SELECT r.IDDocVendRiga FROM DocVendRighe r WHERE r.IDDocVendTestata = 11").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToList()
        Dim before = rows()
        b.Get("Protected/OrdineCliente.aspx?ID=11")
        Toolbar(b, "Print")
        Check(Regex.IsMatch(b.Html, "window\.open\('[^']*\.pdf'\)") AndAlso CInt(Db.Scalar("SELECT t.CodStato FROM DocVendTestate t WHERE t.IDDocVendTestata = 11")) = 2 AndAlso
              rows().SequenceEqual(before), "a confirmed order is printed as it is, not saved again")
    End Sub

End Class
