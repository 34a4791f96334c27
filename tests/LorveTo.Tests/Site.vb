' The sample logins of stubs/Database/03_data.sql, the login step the other tests start from, and the order form's
' grid edits and toolbar.
Public Module Site

    ''' <summary>The checkout the site runs from (scripts/test.sh sets LORVETO_ROOT).</summary>
    Public ReadOnly Root As String = If(Environment.GetEnvironmentVariable("LORVETO_ROOT"), IO.Directory.GetCurrentDirectory())

    ''' <summary>Logs in through LoginCliente.aspx as a user would and returns the browser on the page it lands on.</summary>
    Public Function Login(user As String, password As String, Optional language As String = "it-IT") As Browser
        Dim b As New Browser(language)
        b.Get("LoginCliente.aspx")
        SignIn(b, user, password)
        Return b
    End Function

    ''' <summary>Fills in and confirms the login page the browser is on (the one a protected page redirected to).</summary>
    Public Sub SignIn(b As Browser, user As String, password As String)
        b.Post(New Dictionary(Of String, String) From {{"txtUserName", user}, {"txtUserPwd", password}}, b.Field("rbConferma"))
    End Sub

    ''' <summary>Batch edits of the order form's grid: article ID, column, value, ...</summary>
    Public Function Edits(b As Browser, ParamArray cells() As String) As Dictionary(Of String, String)
        Dim grid = b.Field("rgOrdine"), d As New Dictionary(Of String, String)
        For i = 0 To cells.Length - 1 Step 3
            d($"{grid}$b${cells(i)}${cells(i + 1)}") = cells(i + 2)
        Next
        Return d
    End Function

    ''' <summary>Posts the order form's toolbar button of this value with the given changes.</summary>
    Public Function Toolbar(b As Browser, value As String, Optional changes As Dictionary(Of String, String) = Nothing) As String
        Return b.Post(If(changes, New Dictionary(Of String, String)), b.Field("rtbMain"), value)
    End Function

    Public Function Company() As String
        Return CStr(Db.Scalar("SELECT c.Valore FROM Configurazioni c WHERE c.TipoConf = 1 AND c.Codice = 1"))
    End Function

End Module
