' The sample logins of stubs/Database/03_data.sql and the login step the other tests start from.
Public Module Site

    ''' <summary>The checkout the site runs from (scripts/test.sh sets LORVETO_ROOT).</summary>
    Public ReadOnly Root As String = If(Environment.GetEnvironmentVariable("LORVETO_ROOT"), IO.Directory.GetCurrentDirectory())

    ''' <summary>Logs in through LoginCliente.aspx as a user would and returns the browser on the page it lands on.</summary>
    Public Function Login(user As String, password As String, Optional language As String = "it-IT") As Browser
        Dim b As New Browser(language)
        b.Get("LoginCliente.aspx")
        b.Post(New Dictionary(Of String, String) From {{"txtUserName", user}, {"txtUserPwd", password}}, b.Field("rbConferma"))
        Return b
    End Function

    Public Function Company() As String
        Return CStr(Db.Scalar("SELECT c.Valore FROM Configurazioni c WHERE c.TipoConf = 1 AND c.Codice = 1"))
    End Function

End Module
