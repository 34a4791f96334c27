' Stand-in for the Sydadex framework: sales documents (Sydadex.Doc) over the tables DocVendTestate
' (headers) and DocVendRighe (rows).
Namespace Sydadex.Doc

    Public Class DocVendTestate
        Inherits DB.DBTable(Of DocVendTestata)

        Public Class ColName
            Public Const IDDocVendTestata As String = "IDDocVendTestata"
            Public Const IDClienteFatt As String = "IDClienteFatt"
            Public Const IDClienteFattDest As String = "IDClienteFattDest"
            Public Const CodTipo As String = "CodTipo"
            Public Const Numero As String = "Numero"
            Public Const Data As String = "Data"
        End Class

        <Serializable>
        Public Structure DocVendTestata
            Implements DB.IRecord
            Public ID As Long
            Public IDPV, IDClienteFatt, IDClienteFattDest, IDVettore, IDSchemaPagClienteFatt, IDPVRitiro, IDPrioritaOrdini As Integer
            Public CodTipo As Base.Enumerati.DocVendTestata_Tipo
            Public CodStato As Base.Enumerati.DocVendTestata_Stato
            Public CodAspettoBeni As Base.Enumerati.DocVendTestata_AspettoBeni
            Public CodTipoPorto As Base.Enumerati.DocVendTestata_Porto
            Public CodTipoTrasporto As Base.Enumerati.DocVendTestata_TipoTrasporto
            Public Numero, NumColli As Integer
            Public Suffisso, CausaleTrasporto, Nota As String
            Public Data, DataCons, DataTrasporto As Date
            Public SubTotCostoAggVal, SubTotCostoAggPerc, SubTotScontoVal, SubTotScontoPerc As Decimal
            Public SpeseTrasportoVal, SpeseTrasportoPerc, SpeseTrasportoIVA, Imponibile, Imposta, Acconto, Peso As Decimal
            Public Cliente_Nominativo, Cliente_Cognome, Cliente_PartitaIVA, Cliente_CodiceFiscale, Cliente_Indirizzo As String
            Public Cliente_Citta, Cliente_CAP, Cliente_Provincia, Cliente_IndirizzoEMail, Cliente_Telefono As String
            Public Cliente_IDNazione, Cliente_FatturaPA_IDNazione As Integer
            Public Cliente_FatturaPA_CodTipo As Short
            Public Cliente_FatturaPA_Codice, Cliente_FatturaPA_CodEsigibilitaIVA, Cliente_FatturaPA_IndirizzoPEC As String
            Public ClienteDest_Nominativo, ClienteDest_Indirizzo, ClienteDest_Citta, ClienteDest_CAP, ClienteDest_Provincia As String
            Public ClienteDest_IndirizzoEMail, ClienteDest_Telefono As String
            ' Not a column: the state's description in the language asked for (InfoComuni table 55).
            Public DescrStato As String

            Public Sub SetDefault() Implements DB.IRecord.SetDefault
                ID = -1 : IDPV = 0 : IDClienteFatt = 0 : IDClienteFattDest = 0 : IDVettore = 0 : IDSchemaPagClienteFatt = 0
                IDPVRitiro = 0 : IDPrioritaOrdini = 0 : CodTipo = 0 : CodStato = 0 : CodAspettoBeni = 0 : CodTipoPorto = 0
                CodTipoTrasporto = 0 : Numero = 0 : NumColli = 0 : Suffisso = "" : CausaleTrasporto = "" : Nota = ""
                Data = #1/1/1900# : DataCons = #1/1/1900# : DataTrasporto = #1/1/1900#
                SubTotCostoAggVal = 0 : SubTotCostoAggPerc = 0 : SubTotScontoVal = 0 : SubTotScontoPerc = 0 : SpeseTrasportoVal = 0
                SpeseTrasportoPerc = 0 : SpeseTrasportoIVA = 0 : Imponibile = 0 : Imposta = 0 : Acconto = 0 : Peso = 0
                Cliente_Nominativo = "" : Cliente_Cognome = "" : Cliente_PartitaIVA = "" : Cliente_CodiceFiscale = "" : Cliente_Indirizzo = ""
                Cliente_Citta = "" : Cliente_CAP = "" : Cliente_Provincia = "" : Cliente_IndirizzoEMail = "" : Cliente_Telefono = ""
                Cliente_IDNazione = 0 : Cliente_FatturaPA_IDNazione = 0 : Cliente_FatturaPA_CodTipo = 0 : Cliente_FatturaPA_Codice = ""
                Cliente_FatturaPA_CodEsigibilitaIVA = "" : Cliente_FatturaPA_IndirizzoPEC = "" : ClienteDest_Nominativo = ""
                ClienteDest_Indirizzo = "" : ClienteDest_Citta = "" : ClienteDest_CAP = "" : ClienteDest_Provincia = ""
                ClienteDest_IndirizzoEMail = "" : ClienteDest_Telefono = "" : DescrStato = ""
            End Sub
        End Structure

        ' The headers with the list's computed columns; @p0 is the language of DescrStato.
        Private Const Source As String = "(SELECT t.*, t.Imponibile + t.Imposta AS Totale, COALESCE(d.Descrizione, '') AS ClienteDest_Descrizione, " &
            "COALESCE(i.Descrizione, '') AS DescrStato FROM DocVendTestate t " &
            "LEFT JOIN ClienteFattDestinazioni d ON d.IDClienteFattDest = t.IDClienteFattDest " &
            "LEFT JOIN InfoComuni i ON i.NumTabella = 55 AND i.Codice = t.CodStato AND i.CodLingua = @p0) x"
        Private Const ListOrder As String = "Data DESC, Numero DESC"

        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "DocVendTestate", "IDDocVendTestata")
        End Sub

        Private Shared Function Where(filter As String) As String
            Return If(String.IsNullOrWhiteSpace(filter), "", " WHERE " & filter)
        End Function

        ' The IDs of page pageNum (1-based) of pageSize headers under filter, in order (default: the list's order).
        Public Function GetPageIDs(pageNum As Integer, pageSize As Integer, filter As String, order As String) As Collections.ObjectModel.Collection(Of Long)
            Dim ids As New Collections.ObjectModel.Collection(Of Long)
            Dim sql As String = "SELECT IDDocVendTestata FROM DocVendTestate" & Where(filter) & " ORDER BY " & If(String.IsNullOrWhiteSpace(order), ListOrder, order) & " LIMIT @p0 OFFSET @p1"
            For Each r As DataRow In Fill(sql, Math.Max(1, pageSize), Math.Max(0, pageNum - 1) * Math.Max(1, pageSize)).Rows
                ids.Add(CLng(r(0)))
            Next
            Return ids
        End Function

        Public Function Count(filter As String) As Integer
            Return CInt(Scalar("SELECT COUNT(*) FROM DocVendTestate" & Where(filter)))
        End Function

        ' Every column of the headers plus Totale, ClienteDest_Descrizione (empty for none) and DescrStato.
        Public Function ItemList(fields As String(), where As String, order As String, lingua As Base.Enumerati.Lingua) As DataTable
            Return Query(Source, fields, where, order, lingua)
        End Function

        Public Function GetItem(id As Long, lingua As Base.Enumerati.Lingua) As DocVendTestata
            Return GetRecord(Source, id, lingua)
        End Function

        ' Stores a new header and sets item.ID to its key.
        Public Sub AddItem(ByRef item As DocVendTestata)
            item.ID = Insert(item)
        End Sub

        Public Sub UpdItem(item As DocVendTestata)
            Update(item)
        End Sub

        ' The header's number; one without a number (<= 0) gets the next of its type and year, stored.
        Public Function GetNumero(id As Long) As Integer
            Exec("UPDATE DocVendTestate t SET t.Numero = (SELECT COALESCE(MAX(x.Numero), 0) + 1 FROM DocVendTestate x " &
                 "WHERE x.CodTipo = t.CodTipo AND YEAR(x.Data) = YEAR(t.Data)) WHERE t.IDDocVendTestata = @p0 AND t.Numero <= 0", id)
            Dim v As Object = Scalar("SELECT Numero FROM DocVendTestate WHERE IDDocVendTestata = @p0", id)
            Return If(v Is Nothing OrElse IsDBNull(v), -1, CInt(v))
        End Function
    End Class

    Public Class DocVendRighe
        Inherits DB.DBTable(Of DocVendRiga)

        <Serializable>
        Public Structure DocVendRiga
            Implements DB.IRecord
            Public ID, IDDocVendTestata As Long
            Public NumRiga, IDArt, IDLotto, PezziImballo, IDUnitaMisura, Quantita As Integer
            Public CodTipo As Base.Enumerati.DocVendRiga_Tipo
            Public TipoOmaggio As Base.Enumerati.DocVendRiga_TipoOmaggio
            Public Descrizione, CodAliquotaIVA, ScontoPerc, Nota As String
            Public AliquotaIVA, Prezzo, ScontoVal, CostoAggVal, CostoAggPerc, PrezzoNetto, QtaMisura, Imponibile, Imposta As Decimal

            Public Sub SetDefault() Implements DB.IRecord.SetDefault
                ID = -1 : IDDocVendTestata = 0 : NumRiga = 0 : IDArt = 0 : IDLotto = 0 : PezziImballo = 0 : IDUnitaMisura = 0
                Quantita = 0 : CodTipo = 0 : TipoOmaggio = 0 : Descrizione = "" : CodAliquotaIVA = "" : ScontoPerc = "" : Nota = ""
                AliquotaIVA = 0 : Prezzo = 0 : ScontoVal = 0 : CostoAggVal = 0 : CostoAggPerc = 0 : PrezzoNetto = 0
                QtaMisura = 0 : Imponibile = 0 : Imposta = 0
            End Sub
        End Structure

        Public Sub New(params As DB.DBParams)
            MyBase.New(params, "DocVendRighe", "IDDocVendRiga")
        End Sub

        Public Sub ClearAllRows(idDocVendTestata As Long)
            Exec("DELETE FROM DocVendRighe WHERE IDDocVendTestata = @p0", idDocVendTestata)
        End Sub

        ' Stores a row (NumRiga <= 0: the next number of its document) and sets item.ID to its key.
        Public Sub AddItem(ByRef item As DocVendRiga)
            If item.NumRiga <= 0 Then
                item.NumRiga = CInt(Scalar("SELECT COALESCE(MAX(NumRiga), 0) + 1 FROM DocVendRighe WHERE IDDocVendTestata = @p0", item.IDDocVendTestata))
            End If
            item.ID = Insert(item)
        End Sub
    End Class

End Namespace
