' Jobs 1 and 2: the master's brand and the login page.
Public Class LoginTests

    ''' <summary>
    ''' Both a customer code and a destination code (customer code plus -Dnn) land on the orders
    ''' list; a destination's title names it in parentheses.
    ''' </summary>
    Public Shared Sub CustomerAndDestinationLogInToTheirOrders()
        Dim english As New Browser("en-GB")
        english.Get("LoginCliente.aspx")
        Check(english.Html.Contains(Db.Text(10000001, 2)), "English labels for an English browser")
        ' The company name is escaped before being used in the pattern, and whitespace is allowed
        ' around it inside the title.
        Check(Regex.IsMatch(english.Html, $"<title>\s*{Regex.Escape(Site.Company())}\s*</title>") AndAlso english.Html.Contains("Sydadex B2B"), "company name and product shown")

        Dim b = Site.Login("C001", "bar001")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), $"customer lands on the orders list, not {b.Url}")
        Check(b.Html.Contains("Bar Centrale S.n.c.") AndAlso b.Html.Contains(Db.Text(10000094, 1)), "list title of the customer")

        b = Site.Login("C001-D02", "stazione02")
        Check(b.Url.AbsolutePath.EndsWith("/Protected/OrdiniClienti.aspx"), $"destination lands on the orders list, not {b.Url}")
        Check(b.Html.Contains("(Bar Centrale Stazione)"), "list title names the destination")
    End Sub

    Public Shared Sub WrongLoginsShowTheErrorDialog()
        ' Each pair must be refused: empty fields, unknown codes, wrong passwords, and a
        ' destination code given its customer's password. Every one must stay on the login page
        ' showing text 20000001 with the error icon.
        For Each pair In {({"C001", ""}), ({"", "bar001"}), ({"C999", "bar001"}), ({"C003", "mario003"}), ({"C001", "wrong"}),
                           ({"C001-D01", "bar001"}), ({"C001-D99", "duomo01"}), ({"C002-D01", "duomo01"})}
            Dim b = Site.Login(pair(0), pair(1))
            Check(b.Url.AbsolutePath.EndsWith("/LoginCliente.aspx"), $"{pair(0)}/{pair(1)} stays on the login page")
            Check(b.Html.Contains(Db.Text(20000001, 1)) AndAlso b.Html.Contains("Images/Dialogs/Error48.png"), $"{pair(0)}/{pair(1)} shows error 20000001")
        Next
    End Sub

End Class
