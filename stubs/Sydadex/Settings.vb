' Stand-in for the Sydadex framework: configuration values (Sydadex.Settings.Configurazioni), read from
' the Configurazioni table (TipoConf, Codice, Valore) on every call.
Namespace Sydadex.Settings

    <Serializable>
    Public Class Configurazioni
        Inherits DB.DBObject

        Public Enum TipoConf As Short
            DatiAzienda = 1
            Varie = 2
            PortaleB2B = 10
        End Enum

        Public Enum DatiAzienda
            RagioneSociale = 1
        End Enum

        Public Enum Varie
            CodiceAzienda = 1
        End Enum

        Public Sub New(params As DB.DBParams)
            MyBase.New(params)
        End Sub

        ' The stored text, or Nothing when there is no such value.
        Private Function GetVal(tipo As TipoConf, codice As Integer) As String
            Dim v As Object = Scalar("SELECT Valore FROM Configurazioni WHERE TipoConf = @p0 AND Codice = @p1", tipo, codice)
            Return If(v Is Nothing OrElse IsDBNull(v), Nothing, v.ToString())
        End Function

        Public Function GetValString(tipo As TipoConf, codice As Integer) As String
            Return If(GetVal(tipo, codice), "")
        End Function

        ' "1"/"true" are true, "0"/"false" false.
        Public Function GetValBoolean(tipo As TipoConf, codice As Integer, Optional defaultValue As Boolean = False) As Boolean
            Dim v As String = GetVal(tipo, codice)
            If String.IsNullOrWhiteSpace(v) Then Return defaultValue
            Dim b As Boolean
            If Boolean.TryParse(v.Trim(), b) Then Return b
            Dim n As Integer
            Return If(Integer.TryParse(v.Trim(), n), n <> 0, defaultValue)
        End Function

        Public Function GetValInt32(tipo As TipoConf, codice As Integer) As Integer
            Dim n As Integer
            Return If(Integer.TryParse(GetVal(tipo, codice), n), n, 0)
        End Function

        ' The site keeps this value as a String, so it is returned as the stored text.
        Public Function GetValBinary(tipo As TipoConf, codice As Integer) As String
            Return If(GetVal(tipo, codice), "")
        End Function
    End Class

End Namespace
