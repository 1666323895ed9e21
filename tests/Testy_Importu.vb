''' <summary>
''' End-to-end tests of importing EDK documents. Each builds an XML file with Dokument and Plik,
''' loads and imports it through the shared Program window, then checks rows in the PostgreSQL
''' tables. All classes of the "Program" collection share one Program, whose constructor clears the
''' records only once, so each test uses its own NUMER prefix (N/, U/, B/, K/, D/, L/) to keep its
''' counts apart from the others. Settings changed on the window or in cdn.Bazy are put back in
''' Finally blocks so that later tests see the defaults. Duplicate handling is checked by importing
''' the same file a second time.
''' </summary>
<Collection("Program")>
Public Class Testy_Importu
    Private ReadOnly P As Program

    Public Sub New(ByVal P As Program)
        Me.P = P
    End Sub

    ''' <summary>
    ''' Builds one income document in which only NUMER and NIP vary; the asserts below check EUR,
    ''' 100.00, 430.00, przelew and the dates against the fixed values here.
    ''' </summary>
    Private Shared Function Dokument(ByVal Numer As String, ByVal Nip As String) As XElement
        Return <DOKUMENT_INNY_PRZYCHOD>
                   <REJESTR>EDK</REJESTR><NUMER><%= Numer %></NUMER><DATA_WYSTAWIENIA>2026-03-01</DATA_WYSTAWIENIA><DATA_OPERACJI>2026-03-02</DATA_OPERACJI>
                   <TERMIN>2026-03-20</TERMIN><NAZWA1>Firma Testowa</NAZWA1><NIP><%= Nip %></NIP><KRAJ>PL</KRAJ><FORMA_PLATNOSCI>przelew</FORMA_PLATNOSCI>
                   <WALUTA>EUR</WALUTA><KWOTA_RAZEM>100.00</KWOTA_RAZEM><KWOTA_RAZEM_PLN>430.00</KWOTA_RAZEM_PLN>
               </DOKUMENT_INNY_PRZYCHOD>
    End Function

    ''' <summary>
    ''' Wraps the documents in the ROOT and DOKUMENTY_INNE_PRZYCHOD elements that the loader reads.
    ''' </summary>
    Private Shared Function Plik(ParamArray Dokumenty As XElement()) As XElement
        Return <ROOT><DOKUMENTY_INNE_PRZYCHOD><%= Dokumenty %></DOKUMENTY_INNE_PRZYCHOD></ROOT>
    End Function

    <Fact>
    Public Sub Nowy_NIP_zaklada_kontrahenta_i_zapis_a_ponowny_import_to_duplikat()
        ' 1234563218 passes SprawdzNIP: the weights 6,5,7,2,3,4,5,6,7 on its first nine digits
        ' give 118, and 118 mod 11 = 8, which is its last digit.
        P.Importuj(Plik(Dokument("N/1", "1234563218")))
        ' The record joins the contractor created under its NIP.
        Assert.Equal("1|100.00|430.00|EUR|przelew|2026-03-02|2026-03-20", P.Baza("SELECT count(*) || '|' || max(EDO_KwotaRazem) || '|' || max(EDO_KwotaRazemSys) || '|' || max(EDO_Waluta) || '|' || max(FPl_Nazwa) || '|' || max(EDO_DataDok) || '|' || max(EDO_Termin) FROM cdn.EwidencjeDodatkowe JOIN cdn.FormyPlatnosci ON FPl_FPlID = EDO_FPlID JOIN cdn.Kontrahenci ON Knt_KntID = EDO_PodID WHERE EDO_NumerObcy = 'N/1' AND Knt_Kod = '1234563218' AND Knt_Nip = '1234563218'"))

        P.Importuj(Plik(Dokument("N/1", "1234563218")))
        ' SprawdzDuplikatEwidencji matches NumerObcy, PodID and Typ, so the second import is a
        ' duplicate only because it reuses the contractor made by the first; count(*) is a bigint,
        ' hence 1L.
        Assert.Equal(1L, P.Baza("SELECT count(*) FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy = 'N/1'"))
        Assert.Contains("duplikacja z dokumentem(ami)", P.Status)
    End Sub

    <Fact>
    Public Sub Kontrahent_z_UE_i_osoba_z_PESEL_sa_zakladani_raz()
        Dim Z_UE = Dokument("U/1", "DE123456789")
        Z_UE.<KRAJ>.Value = "DE"
        Dim Osoba = Dokument("U/2", "")
        Osoba.<NAZWA1>.Value = "Jan Kowalski"
        Dim Plik_UE = Plik(Z_UE, Osoba)
        Plik_UE.AddFirst(<KONTRAHENCI><KONTRAHENT><ADRESY><ADRES><NAZWA1>Jan Kowalski</NAZWA1><PESEL>44051401359</PESEL></ADRES></ADRESY></KONTRAHENT></KONTRAHENCI>)
        ' The second import finds both contractors, so both records are duplicates.
        P.Importuj(Plik_UE)
        P.Importuj(Plik_UE)
        Assert.Equal(2L, P.Baza("SELECT count(*) FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy IN ('U/1', 'U/2')"))
        ' DE123456789 is kept whole as Knt_Kod but is split into Knt_NipKraj DE and Knt_Nip
        ' 123456789.
        Assert.Equal("DE|123456789|DE|0|3", P.Baza("SELECT Knt_NipKraj || '|' || Knt_Nip || '|' || Knt_KrajISO || '|' || Knt_Finalny || '|' || Knt_Export FROM cdn.Kontrahenci JOIN cdn.EwidencjeDodatkowe ON EDO_PodID = Knt_KntID WHERE Knt_Kod = 'DE123456789' AND EDO_NumerObcy = 'U/1'"))
        ' U/2 has no NIP, so its contractor takes the PESEL of the KONTRAHENCI entry with the same
        ' NAZWA1.
        Assert.Equal(1, P.Baza("SELECT Knt_Finalny FROM cdn.Kontrahenci JOIN cdn.EwidencjeDodatkowe ON EDO_PodID = Knt_KntID WHERE Knt_Kod = 'PESEL:44051401359' AND EDO_NumerObcy = 'U/2'"))
    End Sub

    <Fact>
    Public Sub Nieokreslony_kontrahent_dla_brakujacego()
        Try
            ' The window is shared by all tests, so this choice is reset in Finally even when an
            ' assert fails.
            P.UI(Sub() P.Okno.RadioButton_Nieokreslony.Checked = True)
            P.Importuj(Plik(Dokument("B/1", "")))
            ' ID 1 is the one contractor row that the Program constructor does not delete.
            Assert.Equal(1, P.Baza("SELECT EDO_PodID FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy = 'B/1'"))
        Finally
            P.UI(Sub() P.Okno.RadioButton1.Checked = True)
        End Try
    End Sub

    <Fact>
    Public Sub Kontrahent_bez_poprawnego_NIP_wedlug_kodu()
        ' Not using the code as akronim, an invalid NIP goes to !NIEOKREŚLONY!, which keeps its own data.
        Dim Bledny_NIP = Dokument("K/1", "1234567890")
        Bledny_NIP.Add(<PODMIOT>K1</PODMIOT>)
        P.Importuj(Plik(Bledny_NIP))
        ' In PostgreSQL, || with NULL gives NULL, so this also requires Knt_Nip of row 1 to be an
        ' empty string.
        Assert.Equal("1|!NIEOKREŚLONY!|", P.Baza("SELECT EDO_PodID || '|' || Knt_Nazwa1 || '|' || Knt_Nip FROM cdn.EwidencjeDodatkowe, cdn.Kontrahenci WHERE Knt_KntID = 1 AND EDO_NumerObcy = 'K/1'"))
        ' Using it, two documents with one code and no NIP share the contractor made for the first.
        Try
            ' Sets the form's field directly, without going through its options panel.
            P.UI(Sub() P.Okno._Uzyj_Kodu_Jako_Akronimu = True)
            Dim Pierwszy = Dokument("K/2", ""), Drugi = Dokument("K/3", "")
            Pierwszy.Add(<PODMIOT>K2</PODMIOT>)
            Drugi.Add(<PODMIOT>K2</PODMIOT>)
            P.Importuj(Plik(Pierwszy, Drugi))
            ' Expects two records, one distinct contractor, coded K2.
            Assert.Equal("2|1|K2", P.Baza("SELECT count(*) || '|' || count(DISTINCT EDO_PodID) || '|' || max(Knt_Kod) FROM cdn.EwidencjeDodatkowe JOIN cdn.Kontrahenci ON Knt_KntID = EDO_PodID WHERE EDO_NumerObcy IN ('K/2', 'K/3')"))
        Finally
            P.UI(Sub() P.Okno._Uzyj_Kodu_Jako_Akronimu = False)
        End Try
    End Sub

    <Fact>
    Public Sub Wersja_demo_zapisuje_dziesiec_z_jedenastu()
        ' 1111111111 is a valid NIP: the weights sum to 45, and 45 mod 11 = 1, its last digit. The
        ' distinct numbers D/1 to D/11 keep every record from being a duplicate, so only the demo
        ' limit stops the eleventh.
        P.Importuj(Plik(Enumerable.Range(1, 11).Select(Function(i) Dokument("D/" & i, "1111111111")).ToArray))
        Assert.Equal(10L, P.Baza("SELECT count(*) FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy LIKE 'D/%'"))
        Assert.Contains("Wersja DEMO przenosi max 10 dokumentów!", P.Status)
    End Sub

    <Fact>
    Public Sub Firma_spoza_cdn_Bazy_nie_loguje_i_nie_importuje()
        P.Wczytaj_Folder({Plik(Dokument("L/1", "1234563218"))})
        ' The company is renamed after loading, so reading the files succeeds and only the login
        ' before import fails.
        P.Baza("UPDATE cdn.Bazy SET Baz_Nazwa = 'Inna firma'")
        Try
            P.Kliknij(P.Okno.Button_Zapisz, ("Błąd logowania", "OK", Nothing))
        Finally
            ' Testy_Startu expects this name in the company list.
            P.Baza("UPDATE cdn.Bazy SET Baz_Nazwa = 'Firma demonstracyjna'")
        End Try
        Assert.Equal(0L, P.Baza("SELECT count(*) FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy = 'L/1'"))
        ' The button must be usable again after the failed login.
        Assert.True(P.UI(Function() P.Okno.Button_Zapisz.Enabled))
    End Sub
End Class
