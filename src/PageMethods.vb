Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Services.Protocols
Imports Sydadex.Settings
Imports Sydadex.Anag
Imports Sydadex.Base.Enumerati
Imports Sydadex.DB
Imports Sydadex.Base
Imports Telerik.Web.UI
Imports Sydadex.Shared
Imports System.Web.SessionState

''' <summary>
''' Provides the session key names and lazy getters that cache the logged-in customer, its language,
''' localized strings and common info in session, and the configuration and a company code in
''' application state. Each getter returns the stored value when present; otherwise it builds the
''' value from the database and stores it, so the first result stays until its key is cleared. The
''' login page sets the customer keys, GetClienteFatt falls back to loading by the stored ID, and
''' GetLocStringClienteFatt chains customer, then language, then string set. GetConfigurazioni and
''' GetLocString also cache in instance fields, so one instance keeps returning its first result
''' even if the stored key changes.
''' </summary>
Friend Class PageMethods

    Friend Const Key_IDClienteFatt As String = "IDClienteFatt"
    Friend Const Key_IDClienteFattDest As String = "IDClienteFattDest"

    Friend Const Key_ClienteFatt As String = "ClienteFatt"
    Friend Const Key_ClienteFattDest As String = "ClienteFattDest"
    Friend Const Key_LinguaClienteFatt As String = "LinguaClienteFatt"

    Friend Const Key_Configurazioni As String = "Configurazioni"
    Friend Const Key_LocStrings As String = "LocStrings"
    Friend Const Key_InfoComuni As String = "InfoComuni"

    Private _Configurations As Sydadex.Settings.Configurazioni = Nothing
    Private _LocStrings As LocStrings = Nothing
    Private _InfoComuni As InfoComuni = Nothing

    ''' <summary>
    ''' Returns -1 when no ID is stored, the same value the login page uses for "not found".
    ''' </summary>
    Friend Function GetIDClienteFatt(Session As HttpSessionState) As Integer
        Dim Res = -1
        If Session(Key_IDClienteFatt) IsNot Nothing Then

            Res = CInt(Session(Key_IDClienteFatt))

        End If

        Return Res

    End Function

    ''' <summary>
    ''' When nothing is cached, loads the record by GetIDClienteFatt and caches it, so later calls
    ''' skip the database.
    ''' </summary>
    Friend Function GetClienteFatt(Session As HttpSessionState) As Sydadex.Anag.ClientiFatt.ClienteFatt
        If Session(Key_ClienteFatt) Is Nothing Then
            Using Obj As New Sydadex.Anag.ClientiFatt(My.Settings.DBParams)
                Dim ClienteFatt As Sydadex.Anag.ClientiFatt.ClienteFatt = Obj.GetItem(GetIDClienteFatt(Session))

                Session(Key_ClienteFatt) = ClienteFatt
                Return ClienteFatt
            End Using
        Else
            Return CType(Session(Key_ClienteFatt), Sydadex.Anag.ClientiFatt.ClienteFatt)
        End If
    End Function

    ''' <summary>
    ''' The language comes from the customer's portal language field and gets its own key; the login
    ''' page does not set this key, but its Session.Clear removes any earlier value.
    ''' </summary>
    Friend Function GetLinguaClienteFatt(Session As HttpSessionState) As Lingua

        If Session(Key_LinguaClienteFatt) Is Nothing Then
            Dim Lingua As Lingua = GetClienteFatt(Session).PortaleB2B_CodLingua
            Session(Key_LinguaClienteFatt) = Lingua

            Return Lingua
        Else
            Return CType(Session(Key_LinguaClienteFatt), Lingua)
        End If

    End Function

    ''' <summary>
    ''' Shared by all sessions through application state; the instance field is checked first, then
    ''' the application entry.
    ''' </summary>
    Public Function GetConfigurazioni(Application As HttpApplicationState) As Configurazioni
        If _Configurations Is Nothing Then
            If Application(Key_Configurazioni) Is Nothing Then
                _Configurations = New Configurazioni(My.Settings.DBParams)
                Application(Key_Configurazioni) = _Configurations
            Else
                _Configurations = CType(Application(Key_Configurazioni), Configurazioni)
            End If
        End If
        Return _Configurations
    End Function


    ''' <summary>
    ''' The Lingua argument only matters when the set is first built; after that, the cached set is
    ''' returned whatever language is passed. ReplaceCRLF is handed straight to GetText.
    ''' </summary>
    Public Function GetLocString(Codice As Integer, Lingua As Lingua, Session As System.Web.SessionState.HttpSessionState, Optional ReplaceCRLF As String = "<br>") As String
        If _LocStrings Is Nothing Then
            If Session(Key_LocStrings) Is Nothing Then
                _LocStrings = New LocStrings(My.Settings.DBParams, Lingua)
                Session(Key_LocStrings) = _LocStrings
            Else
                _LocStrings = CType(Session(Key_LocStrings), LocStrings)
            End If
        End If
        Return _LocStrings.GetText(Codice, ReplaceCRLF)
    End Function

    ''' <summary>
    ''' May hit the database twice on first use: once for the customer record and once for the
    ''' string set.
    ''' </summary>
    Public Function GetLocStringClienteFatt(Codice As Integer, Session As System.Web.SessionState.HttpSessionState) As String
        Return GetLocString(Codice, GetLinguaClienteFatt(Session), Session)
    End Function

    ''' <summary>
    ''' Reads the Varie/CodiceAzienda configuration entry once and keeps it under "StringID" for all
    ''' sessions.
    ''' </summary>
    Public Function GetStringID(Application As HttpApplicationState) As String
        If Application("StringID") Is Nothing Then
            Dim StringID As String = GetConfigurazioni(Application).GetValBinary(Sydadex.Settings.Configurazioni.TipoConf.Varie, CInt(Sydadex.Settings.Configurazioni.Varie.CodiceAzienda))
            Application("StringID") = StringID
            Return StringID
        Else
            Return Application("StringID").ToString
        End If
    End Function

    ''' <summary>
    ''' Unlike the other getters, this one re-reads session on every call and the field only mirrors
    ''' the last result; Lingua is used only when the object is first built.
    ''' </summary>
    Public Function InfoComuni(Lingua As Lingua, Session As System.Web.SessionState.HttpSessionState) As InfoComuni
        If Session(Key_InfoComuni) Is Nothing Then
            _InfoComuni = New InfoComuni(My.Settings.DBParams, Lingua)
            Session(Key_InfoComuni) = _InfoComuni
        Else
            _InfoComuni = CType(Session(Key_InfoComuni), InfoComuni)
        End If
        Return _InfoComuni
    End Function

End Class
