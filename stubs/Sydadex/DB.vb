' Stand-in for the Sydadex framework: connection parameters (DBParams), the stored-procedure runner
' (named MSSqlServer as in the framework, but talking to MariaDB through MySqlConnector) and the
' common SQL code of the data classes (DBObject, DBTable).
Namespace Sydadex.DB

    ' Kept in Web.config as an XML-serialized application setting.
    <Serializable>
    Public Class DBParams
        Public Property Server As String = "127.0.0.1"
        Public Property Port As Integer = 3306
        Public Property Database As String = String.Empty
        Public Property User As String = String.Empty
        Public Property Password As String = String.Empty

        ' MySqlConnector connection string; timeouts in seconds.
        Public Function ConnString(connectTimeout As Integer, commandTimeout As Integer) As String
            Dim b As New MySqlConnectionStringBuilder With {
                .Server = Server, .Port = CUInt(Port), .Database = Database, .UserID = User, .Password = Password,
                .ConnectionTimeout = CUInt(Math.Max(0, connectTimeout)), .DefaultCommandTimeout = CUInt(Math.Max(0, commandTimeout)),
                .SslMode = MySqlSslMode.None, .CharacterSet = "utf8mb4"}
            Return b.ConnectionString
        End Function
    End Class

    Namespace SqlServer
        Public Class MSSqlServer

            Public Class SqlDBStoredProc
                Public Property Name As String
                Public Property ParamNames As String()
                Public Property ParamValues As Object()
                Public Sub New(name As String, paramNames As String(), paramValues As Object())
                    Me.Name = name : Me.ParamNames = paramNames : Me.ParamValues = paramValues
                End Sub
            End Class

            ' An opened connection; the caller closes it.
            Public Function OpenDBConn(params As DBParams, connectTimeout As Integer, commandTimeout As Integer) As DbConnection
                Dim cn As New MySqlConnection(params.ConnString(connectTimeout, commandTimeout))
                cn.Open()
                Return cn
            End Function

            ' Runs the stored procedure with ParamNames/ParamValues and returns its first result set (the page
            ' passes Nothing, Nothing, True, Nothing for the last four arguments).
            Public Function GetDataTable(sp As SqlDBStoredProc, cn As DbConnection, tr As DbTransaction, tableName As String,
                                         throwOnError As Boolean, commandTimeout As Object) As DataTable
                Dim dt As New DataTable(sp.Name)
                Using c As New MySqlCommand(sp.Name, DirectCast(cn, MySqlConnection))
                    c.CommandType = CommandType.StoredProcedure
                    For i = 0 To sp.ParamNames.Length - 1
                        c.Parameters.AddWithValue(sp.ParamNames(i), DBObject.DbValue(sp.ParamValues(i)))
                    Next
                    Using da As New MySqlDataAdapter(c)
                        da.Fill(dt)
                    End Using
                End Using
                Return dt
            End Function
        End Class
    End Namespace

    ' Base of the data classes. Every call takes a pooled connection and closes it, so instances
    ' kept in Application or Session can be used by several requests at once; Dispose has nothing to free.
    <Serializable>
    Public MustInherit Class DBObject
        Implements IDisposable

        Protected ReadOnly Params As DBParams

        Protected Sub New(params As DBParams)
            Me.Params = params
        End Sub

        Friend Shared Function DbValue(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is [Enum] Then Return Convert.ChangeType(v, [Enum].GetUnderlyingType(v.GetType()))
            Return v
        End Function

        ' Runs sql with args bound as @p0, @p1, ...
        Private Function Run(Of R)(sql As String, args As Object(), f As Func(Of MySqlCommand, R)) As R
            Using cn As New MySqlConnection(Params.ConnString(30, 120))
                cn.Open()
                Using c As New MySqlCommand(sql, cn)
                    For i = 0 To args.Length - 1
                        c.Parameters.AddWithValue("@p" & i, DbValue(args(i)))
                    Next
                    Return f(c)
                End Using
            End Using
        End Function

        Protected Function Fill(sql As String, ParamArray args As Object()) As DataTable
            Return Run(sql, args, Function(c)
                                      Dim dt As New DataTable
                                      Using da As New MySqlDataAdapter(c)
                                          da.Fill(dt)
                                      End Using
                                      Return dt
                                  End Function)
        End Function

        ' Returns the last inserted ID.
        Protected Function Exec(sql As String, ParamArray args As Object()) As Long
            Return Run(sql, args, Function(c)
                                      c.ExecuteNonQuery()
                                      Return c.LastInsertedId
                                  End Function)
        End Function

        Protected Function Scalar(sql As String, ParamArray args As Object()) As Object
            Return Run(sql, args, Function(c) c.ExecuteScalar())
        End Function

        ' SELECT fields FROM source [WHERE where] [ORDER BY order]: where and order are the caller's own SQL.
        Protected Function Query(source As String, fields As String(), where As String, order As String, ParamArray args As Object()) As DataTable
            Dim sql As String = "SELECT " & If(fields Is Nothing OrElse fields.Length = 0, "*", String.Join(", ", fields)) & " FROM " & source
            If Not String.IsNullOrWhiteSpace(where) Then sql &= " WHERE " & where
            If Not String.IsNullOrWhiteSpace(order) Then sql &= " ORDER BY " & order
            Return Fill(sql, args)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Interface IRecord
        Sub SetDefault()
    End Interface

    ' A table whose records are Structures: public fields named as the columns, ID for the key column.
    Public MustInherit Class DBTable(Of T As {Structure, IRecord})
        Inherits DBObject

        Protected ReadOnly Table As String, Key As String
        Private Shared _Fields As List(Of Reflection.FieldInfo)

        Protected Sub New(params As DBParams, table As String, key As String)
            MyBase.New(params)
            Me.Table = table : Me.Key = key
        End Sub

        ' The record's fields that are columns of the table, the key excluded.
        Private Function Fields() As List(Of Reflection.FieldInfo)
            If _Fields Is Nothing Then
                Dim cols As DataColumnCollection = Fill("SELECT * FROM " & Table & " LIMIT 0").Columns
                _Fields = GetType(T).GetFields().Where(Function(f) f.Name <> "ID" AndAlso cols.Contains(f.Name)).ToList()
            End If
            Return _Fields
        End Function

        Private Shared Function ConvertTo(v As Object, t As Type) As Object
            If t.IsEnum Then Return [Enum].ToObject(t, v)
            Return Convert.ChangeType(v, t)
        End Function

        ' The record of the row (SetDefault values when row is Nothing or for missing/NULL columns).
        Protected Function ToRecord(row As DataRow) As T
            ' Typed as IRecord, not Object: VB copies boxed structures passed as Object, so SetValue would be lost.
            Dim o As IRecord = New T
            o.SetDefault()
            If row IsNot Nothing Then
                For Each f In GetType(T).GetFields()
                    Dim col As String = If(f.Name = "ID", Key, f.Name)
                    If row.Table.Columns.Contains(col) AndAlso Not IsDBNull(row(col)) Then f.SetValue(o, ConvertTo(row(col), f.FieldType))
                Next
            End If
            Return DirectCast(o, T)
        End Function

        Protected Function GetRecord(source As String, id As Long, ParamArray args As Object()) As T
            Dim a As New List(Of Object)(args) From {id}
            Dim dt As DataTable = Query(source, Nothing, Key & " = @p" & args.Length, Nothing, a.ToArray())
            Return ToRecord(If(dt.Rows.Count > 0, dt.Rows(0), Nothing))
        End Function

        Protected Function FindID(codeColumn As String, code As String) As Long
            Dim v As Object = Scalar("SELECT " & Key & " FROM " & Table & " WHERE " & codeColumn & " = @p0 LIMIT 1", code)
            Return If(v Is Nothing OrElse IsDBNull(v), -1L, CLng(v))
        End Function

        ' Inserts the record and returns the new key.
        Protected Function Insert(item As T) As Long
            Dim fs = Fields()
            Return Exec("INSERT INTO " & Table & " (" & String.Join(", ", fs.Select(Function(f) f.Name)) & ") VALUES (" &
                        String.Join(", ", fs.Select(Function(f, i) "@p" & i)) & ")", fs.Select(Function(f) f.GetValue(item)).ToArray())
        End Function

        Protected Sub Update(item As T)
            Dim fs = Fields()
            Dim args = fs.Select(Function(f) f.GetValue(item)).ToList()
            args.Add(GetType(T).GetField("ID").GetValue(item))
            Exec("UPDATE " & Table & " SET " & String.Join(", ", fs.Select(Function(f, i) f.Name & " = @p" & i)) &
                 " WHERE " & Key & " = @p" & fs.Count, args.ToArray())
        End Sub
    End Class

End Namespace
