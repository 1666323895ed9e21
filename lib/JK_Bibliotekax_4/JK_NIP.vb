''' <summary>
''' Countries of the European Union, for NIP prefixes and addresses.
''' </summary>
Public Module JK_NIP
    ' The code and the Polish name of each member state. Greece's NIP prefix EL follows its ISO code GR.
    Private ReadOnly Kraje_UE As String() = {"AT Austria", "BE Belgia", "BG Bułgaria", "HR Chorwacja", "CY Cypr", "CZ Czechy", "DK Dania", "EE Estonia", "FI Finlandia", "FR Francja", "GR Grecja", "EL Grecja", "ES Hiszpania", "NL Holandia", "IE Irlandia", "LT Litwa", "LU Luksemburg", "LV Łotwa", "MT Malta", "DE Niemcy", "PL Polska", "PT Portugalia", "RO Rumunia", "SK Słowacja", "SI Słowenia", "SE Szwecja", "HU Węgry", "IT Włochy"}

    ''' <summary>
    ''' The entry of Kraj, given as its code or its Polish name in any case, or Nothing when Kraj is
    ''' not a member state.
    ''' </summary>
    Private Function Kraj_UE(ByVal Kraj As String) As String
        Kraj = (Kraj & "").Trim.ToUpper
        Return Kraje_UE.FirstOrDefault(Function(k) k.Substring(0, 2) = Kraj OrElse k.Substring(3).ToUpper = Kraj)
    End Function

    ''' <summary>
    ''' The Polish name of the member state given by its code or its name, "" for anything else.
    ''' </summary>
    Public Function JK_Oddaj_Kraj_UE_Nazwa(ByVal Kraj As String) As String
        Return If(Kraj_UE(Kraj)?.Substring(3), "")
    End Function

    ''' <summary>
    ''' The ISO code of the member state given by its name or its code, "" for anything else.
    ''' </summary>
    Public Function JK_Oddaj_Kraj_UE_ISO(ByVal Kraj As String) As String
        Dim Nazwa = JK_Oddaj_Kraj_UE_Nazwa(Kraj)
        Return If(Nazwa = "", "", Kraj_UE(Nazwa).Substring(0, 2))
    End Function
End Module
