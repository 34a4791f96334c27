' Job 11: Print saves the order and opens the PDF of Reports/Documenti/OrdineCliente.frx.
Public Class PrintTests

    Public Shared Sub PrintOpensThePdfOfTheSavedOrder()
        Dim b = Site.Login("C001", "bar001")
        b.Get("Protected/OrdineCliente.aspx")
        Toolbar(b, "Print", Edits(b, "3", "Quantita", "4", "9", "Quantita", "1"))
        Dim id = CLng(b.Form()(b.Field("hfIDDocVendTestata")))
        Check(id > 0, "Print saved the new order")
        Dim pdf = Regex.Match(b.Html, "window\.open\('([^']*\.pdf)'\)")
        Check(pdf.Success, "the page opens the report")
        Dim text = b.Get(pdf.Groups(1).Value)
        Check(text.StartsWith("%PDF-"), "a PDF")
        Dim numero = Db.Scalar("SELECT t.Numero FROM DocVendTestate t WHERE t.IDDocVendTestata = @p0", id)
        Check(text.Contains($"Ordine n. {numero} ") AndAlso text.Contains("(ART003") AndAlso text.Contains("(ART009") AndAlso
              Not text.Contains("(ART001"), "the PDF holds the order's number and rows")
    End Sub

End Class
