''' <summary>
''' The program's data: its extra parameters, and the EDK documents with their counterparties.
''' </summary>
Public Module JK_Struktury
    ''' <summary>
    ''' The parameters that Form_Pusta's options panel shows.
    ''' </summary>
    Public MyApp_Par_Dodatkowe As New MyApp_Par_Dodatkowe_Class

    Public Class MyApp_Par_Dodatkowe_Class
        Public Parametry As New List(Of Par_Dodatkowy)

        ''' <summary>
        ''' Keeps the parameter for the options panel, and writes Wartosc to the registry when the
        ''' key is missing, so that the program can read it back at once.
        ''' </summary>
        Public Sub AddNew(ByVal Nazwa As String, ByVal Wartosc As String, Optional ByVal Opis As String = "", Optional ByVal Typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.Tekst, Optional ByVal Wartosci As String() = Nothing)
            Parametry.Add(New Par_Dodatkowy With {.Nazwa = Nazwa, .Typ = Typ, .Wartosci = Wartosci})
            Rejestr_Odczytaj_DopiszJakNieMa(Nazwa, Wartosc)
        End Sub

        Public Class Par_Dodatkowy
            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                Tekst
                ListaWartosci_ZbiorczoZKreskami
            End Enum
            Public Nazwa As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Wartosci As String()
        End Class
    End Class

    ''' <summary>
    ''' A counterparty. Its texts start as "" because the code trims them unchecked.
    ''' </summary>
    Public Class Podmiot
        Public Kod As String = "", Nazwa1 As String = "", Nazwa2 As String = "", Nazwa3 As String = "", Nip_Kraj As String = "", Nip As String = "", PESEL As String = ""
        Public Adres As New Adres_Class

        Public Class Adres_Class
            Public Kraj As String = "", Ulica As String = "", NrDomu As String = "", NrLokalu As String = "", Miasto As String = "", KodPocztowy As String = ""
        End Class

        ''' <summary>
        ''' Nip_Kraj and Nip together, "" when Nip is blank.
        ''' </summary>
        Public ReadOnly Property Nip_Pelny As String
            Get
                Return If(Nip.Trim = "", "", Nip_Kraj & Nip)
            End Get
        End Property

        ''' <summary>
        ''' Two leading letters become Nip_Kraj and the rest Nip. Without them Nip_Kraj is "" and Nip
        ''' the whole text.
        ''' </summary>
        Public Sub NIP_rozbij_na_NIP_i_kraj(ByVal Tekst As String)
            If Tekst.Length >= 2 AndAlso Char.IsLetter(Tekst(0)) AndAlso Char.IsLetter(Tekst(1)) Then
                Nip_Kraj = Tekst.Substring(0, 2).ToUpper
                Nip = Tekst.Substring(2)
            Else
                Nip_Kraj = ""
                Nip = Tekst
            End If
        End Sub

        ''' <summary>
        ''' The name that the grid shows for the counterparty.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Nazwa1
        End Function
    End Class

    ''' <summary>
    ''' The counterparties read from KONTRAHENCI. They are Shared, so the loader's _Knt serves
    ''' although it is never created.
    ''' </summary>
    Public Class Podmioty_Class
        Public Shared Podmioty As New List(Of Podmiot)

        Public Shared Sub AddNew(ByVal Podmiot As Podmiot)
            Podmioty.Add(Podmiot)
        End Sub

        ''' <summary>
        ''' The first counterparty with this Nazwa1, or an empty Podmiot when there is none.
        ''' </summary>
        Public Shared Function OddajPodmiot_by_Nazwa1(ByVal Nazwa1 As String) As Podmiot
            Return If(Podmioty.Find(Function(p) p.Nazwa1 = Nazwa1), New Podmiot)
        End Function
    End Class

    ''' <summary>
    ''' The loaded documents. They are Shared by every instance of the class.
    ''' </summary>
    Public Class Dokumenty_EDK_Class
        ''' <summary>
        ''' Nothing until the first load.
        ''' </summary>
        Public Shared Dokumenty_EDK As Dokument_EDK_Class()

        Public Shared Sub AddNew(ByVal Dokument As Dokument_EDK_Class)
            Dim Liczba = If(Dokumenty_EDK Is Nothing, 0, Dokumenty_EDK.Length)
            ReDim Preserve Dokumenty_EDK(Liczba)
            Dokumenty_EDK(Liczba) = Dokument
        End Sub

        ''' <summary>
        ''' One EDK document. Its fields are properties, so that the grid shows them as columns.
        ''' Amounts and rates are kept as text, as read from the file.
        ''' </summary>
        Public Class Dokument_EDK_Class
            Public Enum _TypRejestru
                Przychody = 1
                Rozchody = 2
            End Enum
            ' An auto-property would declare a field _TypRejestru, the name of the enum.
            Private Typ As _TypRejestru
            Public Property TypRejestru As _TypRejestru
                Get
                    Return Typ
                End Get
                Set(value As _TypRejestru)
                    Typ = value
                End Set
            End Property
            Public Property Rejestr As String
            Public Property NrDokumentu As String
            Public Property DataWystawienia As Date
            Public Property DataOperacji As Date
            Public Property DataZapisu As Date
            Public Property Termin As Date
            Public Property DataKursu As Date
            Public Property Podmiot As New Podmiot
            Public Property Kategoria As String
            Public Property Kategoria_Opis As String
            Public Property FormaPlatnosci As String
            Public Property Waluta As String
            Public Property Kwota_Wal As String
            Public Property Kwota As String
            Public Property KursMianownik As String
            Public Property KursLicznik As String
            Public Property Platnosci As Integer
        End Class
    End Class
End Module
