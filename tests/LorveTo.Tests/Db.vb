' Reads the site's MariaDB database (the sample data that scripts/test.sh loads) to check what the pages show and store.
Public Module Db

    Private ReadOnly ConnString As String = If(Environment.GetEnvironmentVariable("LORVETO_DB"),
        "Server=127.0.0.1;Port=3306;Database=lorveto;User ID=lorveto;Password=lorveto")

    Public Function Table(sql As String, ParamArray values() As Object) As DataTable
        Using cn As New MySqlConnector.MySqlConnection(ConnString), cmd As New MySqlConnector.MySqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue($"@p{i}", values(i))
            Next
            cn.Open()
            Dim dt As New DataTable
            dt.Load(cmd.ExecuteReader())
            Return dt
        End Using
    End Function

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Dim dt = Table(sql, values)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    ''' <summary>The localized text of a code (language 1 Italian, 2 English), as the pages show it.</summary>
    Public Function Text(code As Integer, language As Integer) As String
        Return CStr(Scalar("SELECT s.Testo FROM LocStrings s WHERE s.Codice = @p0 AND s.CodLingua = @p1", code, language))
    End Function

End Module
