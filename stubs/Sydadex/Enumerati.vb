' Stand-in for the Sydadex framework: the enumerations (Sydadex.Base.Enumerati) that the site names.
' The numbers are this stand-in's own; stubs/Database uses the same ones.
Namespace Sydadex.Base.Enumerati

    Public Enum Lingua As Short
        Italiano = 1
        Inglese = 2
        EN = 2
        Tedesco = 3
    End Enum

    Public Enum DocVendTestata_Tipo As Short
        Preventivo = 1
        Ordine = 2
        DDT = 3
        Fattura = 4
    End Enum

    ' InfoComuni table 55 holds the descriptions of these states.
    Public Enum DocVendTestata_Stato As Short
        RegistrazioneProvvisoria = 1
        Confermato = 2
        Evaso = 3
    End Enum

    Public Enum DocVendRiga_Tipo As Short
        Standard = 1
        Descrittiva = 2
    End Enum

    Public Enum DocVendRiga_TipoOmaggio As Short
        NonApplicabile = 0
        Omaggio = 1
    End Enum

    Public Enum DocVendTestata_AspettoBeni As Short
        Normale = 1
    End Enum

    Public Enum DocVendTestata_Porto As Short
        Franco = 1
        Assegnato = 2
    End Enum

    Public Enum DocVendTestata_TipoTrasporto As Short
        Normale = 1
    End Enum

End Namespace
