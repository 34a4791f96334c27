' Stand-in for the Sydadex framework: the registry classes (Sydadex.Anag) over the tables
' ClientiFatt, ClienteFattDestinazioni, RepartiProd, Categorie, Classi and SottoClassi.
Namespace Sydadex.Anag

    Public Class ClientiFatt
        Inherits DB.DBTable(Of ClienteFatt)

        <Serializable>
        Public Structure ClienteFatt
            Implements DB.IRecord
            Public ID As Integer
            Public RagioneSociale, Cognome, PartitaIVA, CodiceFiscale, Indirizzo, CAP, Citta, Provincia As String
            Public IDNazione As Integer
            Public IndirizzoEMail, Telefono As String
            Public FatturaPA_CodTipo As Short
            Public FatturaPA_IDNazione As Integer
            Public FatturaPA_Codice, FatturaPA_EsigibilitaIVA, FatturaPA_IndirizzoPEC As String
            Public IDPrioritaOrdini, IDAssortimentoArt, IDClusterPrezzi, CodPrezzo As Integer
            Public ScontoPerc As String
            Public PortaleB2B_FLEnable As Boolean
            Public PortaleB2B_Password As String
            Public PortaleB2B_CodLingua As Base.Enumerati.Lingua

            Public Sub SetDefault() Implements DB.IRecord.SetDefault
                ID = -1 : IDNazione = 0 : FatturaPA_CodTipo = 0 : FatturaPA_IDNazione = 0
                IDPrioritaOrdini = 0 : IDAssortimentoArt = 0 : IDClusterPrezzi = 0 : CodPrezzo = 0
                PortaleB2B_FLEnable = False : PortaleB2B_CodLingua = Base.Enumerati.Lingua.Italiano
                RagioneSociale = "" : Cognome = "" : PartitaIVA = "" : CodiceFiscale = "" : Indirizzo = ""
                CAP = "" : Citta = "" : Provincia = "" : IndirizzoEMail = "" : Telefono = "" : FatturaPA_Codice = ""
                FatturaPA_EsigibilitaIVA = "" : FatturaPA_IndirizzoPEC = "" : ScontoPerc = "" : PortaleB2B_Password = ""
            End Sub
        End Structure

        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "ClientiFatt", "IDClienteFatt")
        End Sub

        ' ID of the customer with this code, -1 when unknown.
        Public Function GetItemID(codice As String) As Integer
            Return CInt(FindID("Codice", codice))
        End Function

        Public Function GetItem(id As Integer) As ClienteFatt
            Return GetRecord(Table, id)
        End Function
    End Class

    Public Class ClienteFattDestinazioni
        Inherits DB.DBTable(Of ClienteFattDestinazione)

        Public Class ColName
            Public Const IDClienteFattDest As String = "IDClienteFattDest"
            Public Const IDClienteFatt As String = "IDClienteFatt"
            Public Const Descrizione As String = "Descrizione"
            Public Const IndirizzoCompleto As String = "IndirizzoCompleto"
        End Class

        <Serializable>
        Public Structure ClienteFattDestinazione
            Implements DB.IRecord
            Public ID, IDClienteFatt As Integer
            Public Descrizione, Indirizzo, CAP, Citta, SiglaProv, PortaleB2B_Password As String

            Public Sub SetDefault() Implements DB.IRecord.SetDefault
                ID = -1 : IDClienteFatt = -1
                Descrizione = "" : Indirizzo = "" : CAP = "" : Citta = "" : SiglaProv = "" : PortaleB2B_Password = ""
            End Sub
        End Structure

        ' The table with the computed IndirizzoCompleto ("address, postcode city (province)").
        Private Const Source As String = "(SELECT d.*, CONCAT_WS(', ', NULLIF(d.Indirizzo, ''), NULLIF(TRIM(CONCAT(d.CAP, ' ', d.Citta, " &
            "IF(d.SiglaProv = '', '', CONCAT(' (', d.SiglaProv, ')')))), '')) AS IndirizzoCompleto FROM ClienteFattDestinazioni d) x"

        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "ClienteFattDestinazioni", "IDClienteFattDest")
        End Sub

        ' ID of the destination with this code, -1 when unknown.
        Public Function GetItemID(codice As String) As Integer
            Return CInt(FindID("Codice", codice))
        End Function

        Public Function GetItem(id As Integer) As ClienteFattDestinazione
            Return GetRecord(Table, id)
        End Function

        Public Function ItemList(fields As String(), where As String, order As String) As DataTable
            Return Query(Source, fields, where, order)
        End Function
    End Class

    ' A simple coded table listed by the filter combos.
    Public MustInherit Class TabellaCodificata
        Inherits DB.DBObject

        Private ReadOnly _Table As String

        Protected Sub New(params As DB.DBParams, table As String)
            MyBase.New(params)
            _Table = table
        End Sub

        ' The page passes Nothing for the last two arguments.
        Public Function ItemList(fields As String(), where As String, order As String, groupBy As String, maxRows As Object) As DataTable
            Return Query(_Table, fields, where, order)
        End Function
    End Class

    Public Class RepartiProd
        Inherits TabellaCodificata
        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "RepartiProd")
        End Sub
    End Class

    Public Class Categorie
        Inherits TabellaCodificata
        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "Categorie")
        End Sub
    End Class

    Public Class Classi
        Inherits TabellaCodificata
        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "Classi")
        End Sub
    End Class

    Public Class SottoClassi
        Inherits TabellaCodificata
        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "SottoClassi")
        End Sub
    End Class

End Namespace
