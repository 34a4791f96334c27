' Stand-in for the Sydadex framework: localized texts (LocStrings, table LocStrings) and the common
' coded descriptions (InfoComuni, table InfoComuni), both per language and cached per instance.
Namespace Sydadex.Base

    <Serializable>
    Public Class LocStrings
        Inherits DB.DBObject

        Private ReadOnly _Lingua As Enumerati.Lingua
        Private ReadOnly _Cache As New Dictionary(Of Integer, String)

        Public Sub New(params As DB.DBParams, lingua As Enumerati.Lingua)
            MyBase.New(params)
            _Lingua = lingua
        End Sub

        ' The text of codice in this language (Italian when it has none, "#codice" when none at all);
        ' CR/LF become replaceCRLF unless that is Nothing.
        Public Function GetText(codice As Integer, replaceCRLF As String) As String
            Dim s As String = Nothing
            SyncLock _Cache
                If Not _Cache.TryGetValue(codice, s) Then
                    Dim v As Object = Scalar("SELECT Testo FROM LocStrings WHERE Codice = @p0 AND CodLingua IN (@p1, @p2) ORDER BY CodLingua = @p1 DESC LIMIT 1",
                                             codice, _Lingua, Enumerati.Lingua.Italiano)
                    s = If(v Is Nothing OrElse IsDBNull(v), "#" & codice, v.ToString())
                    _Cache(codice) = s
                End If
            End SyncLock
            If replaceCRLF IsNot Nothing Then s = s.Replace(vbCrLf, replaceCRLF).Replace(vbCr, replaceCRLF).Replace(vbLf, replaceCRLF)
            Return s
        End Function
    End Class

    <Serializable>
    Public Class InfoComuni
        Inherits DB.DBObject

        Private ReadOnly _Lingua As Enumerati.Lingua
        Private ReadOnly _Tables As New Dictionary(Of Integer, Dictionary(Of Short, String))

        Public Sub New(params As DB.DBParams, lingua As Enumerati.Lingua)
            MyBase.New(params)
            _Lingua = lingua
        End Sub

        ' Description of codice in table numTabella (loaded whole at first use); empty when unknown.
        Public Function GetOnMemoryItemDescr(numTabella As Integer, codice As Short) As String
            Dim t As Dictionary(Of Short, String) = Nothing
            SyncLock _Tables
                If Not _Tables.TryGetValue(numTabella, t) Then
                    t = New Dictionary(Of Short, String)
                    For Each r As DataRow In Fill("SELECT Codice, Descrizione FROM InfoComuni WHERE NumTabella = @p0 AND CodLingua = @p1", numTabella, _Lingua).Rows
                        t(CShort(r("Codice"))) = r("Descrizione").ToString()
                    Next
                    _Tables(numTabella) = t
                End If
            End SyncLock
            Dim s As String = Nothing
            Return If(t.TryGetValue(codice, s), s, String.Empty)
        End Function
    End Class

End Namespace
