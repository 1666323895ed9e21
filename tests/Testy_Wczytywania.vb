Imports System.IO
Imports JK_Bibliotekax_4
Imports JK_ImportEDK_XML

<Collection("Program")>
Public Class Testy_Wczytywania
    Private ReadOnly P As Program

    Public Sub New(ByVal P As Program)
        Me.P = P
    End Sub

    <Fact>
    Public Sub Folder_daje_dokumenty_obu_sekcji()
        ' Two files are read from one folder: the first gives a document of the
        ' DOKUMENTY_INNE_ROZCHOD section and a contractor with a PESEL, the second a document of
        ' the DOKUMENTY_INNE_PRZYCHOD section.
        P.Wczytaj_Folder({
            <ROOT>
                <KONTRAHENCI>
                    <KONTRAHENT><ADRESY><ADRES><NAZWA1>Jan Kowalski</NAZWA1><PESEL>44051401359</PESEL></ADRES></ADRESY></KONTRAHENT>
                </KONTRAHENCI>
                <DOKUMENTY_INNE_ROZCHOD>
                    <DOKUMENT_INNY_ROZCHOD>
                        <TYP>R</TYP><NUMER>R/1</NUMER><NUMER_OBCY>OB-1</NUMER_OBCY><DATA_WYSTAWIENIA>2026-03-01</DATA_WYSTAWIENIA>
                        <NAZWA1>Jan Kowalski</NAZWA1><NIP>DE 123-456-789</NIP><KWOTA_RAZEM>100.50</KWOTA_RAZEM>
                    </DOKUMENT_INNY_ROZCHOD>
                </DOKUMENTY_INNE_ROZCHOD>
            </ROOT>,
            <ROOT>
                <DOKUMENTY_INNE_PRZYCHOD>
                    <DOKUMENT_INNY_PRZYCHOD>
                        <NUMER>P/1</NUMER><NUMER_OBCY>P/1</NUMER_OBCY><NIP_KRAJ>PL</NIP_KRAJ><NIP>1234563218</NIP><KWOTA_RAZEM_PLN>2.5</KWOTA_RAZEM_PLN>
                    </DOKUMENT_INNY_PRZYCHOD>
                </DOKUMENTY_INNE_PRZYCHOD>
            </ROOT>})

        ' The count covers the documents from both files.
        Assert.Equal("Rozpocznij import, liczba dokumentów: 2", P.UI(Function() P.Okno.Button_Zapisz.Text))
        Assert.True(P.UI(Function() P.Okno.Button_Zapisz.Enabled))
        Assert.Equal(2, P.UI(Function() P.Okno.DGV.Rows.Count))
        ' NUMER and NUMER_OBCY are joined with vbNewLine when they differ; P/1, whose two values
        ' are equal, is matched below by NUMER alone.
        Dim R = _Dokumenty.Dokumenty_EDK.Single(Function(d) d.NrDokumentu = "R/1" & vbNewLine & "OB-1")
        Assert.Equal(Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Rozchody, R.TypRejestru)
        Assert.Equal(New Date(2026, 3, 1), R.DataWystawienia)
        ' The PESEL comes from the KONTRAHENCI entry with the same NAZWA1, and DE 123-456-789
        ' loses its spaces and dashes and is split into DE and 123456789.
        Assert.Equal(("44051401359", "DE", "123456789"), (R.Podmiot.PESEL, R.Podmiot.Nip_Kraj, R.Podmiot.Nip))
        ' A KWOTA_RAZEM of 100.50 is kept as text with a decimal comma.
        Assert.Equal("100,50", R.Kwota_Wal)
        Dim Przychod = _Dokumenty.Dokumenty_EDK.Single(Function(d) d.NrDokumentu = "P/1")
        Assert.Equal(Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Przychody, Przychod.TypRejestru)
        Assert.Equal(("PL", "1234563218"), (Przychod.Podmiot.Nip_Kraj, Przychod.Podmiot.Nip))
        ' KWOTA_RAZEM_PLN fills Kwota, while KWOTA_RAZEM fills Kwota_Wal.
        Assert.Equal("2,5", Przychod.Kwota)
    End Sub

    <Fact>
    Public Sub Bledny_plik_pokazuje_komunikat_i_blokuje_import()
        Dim Plik = Path.GetTempFileName
        ' When unchecked, Button_Wczytaj opens a file dialog instead of the folder browser that
        ' Wczytaj_Folder uses.
        P.UI(Sub() P.Okno.CheckBox1.Checked = False)
        ' The first text is XML that is never closed; the second is well formed but its TERMIN is
        ' not a date.
        For Each Przypadek In {("<ROOT><DOKUMENTY_INNE_PRZYCHOD>", "Błąd struktury XML"),
                               ("<ROOT><DOKUMENTY_INNE_PRZYCHOD><DOKUMENT_INNY_PRZYCHOD><TERMIN>jutro</TERMIN></DOKUMENT_INNY_PRZYCHOD></DOKUMENTY_INNE_PRZYCHOD></ROOT>", "Błąd dekodowania danych pliku XML")}
            File.WriteAllText(Plik, Przypadek.Item1)
            ' The file name box of the Open dialog is the combo box whose text is *.xml.
            P.Kliknij(P.Okno.Button_Wczytaj,
                      ("Open", "Open", Sub(Dialog) Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "*.xml").Text = Plik),
                      (Przypadek.Item2, "OK", Nothing))
            ' After either error the button shows no count and stays disabled.
            Assert.Equal("Rozpocznij import", P.UI(Function() P.Okno.Button_Zapisz.Text))
            Assert.False(P.UI(Function() P.Okno.Button_Zapisz.Enabled))
        Next
    End Sub

    <Fact>
    Public Sub Plik_bez_dokumentow_lub_bledny_nie_usuwa_dokumentow_innych_plikow()
        ' A file without a document section loads with a count of 0 and shows no message.
        P.Wczytaj_Folder({<ROOT><KONTRAHENCI/></ROOT>})
        Assert.Equal("Rozpocznij import, liczba dokumentów: 0", P.UI(Function() P.Okno.Button_Zapisz.Text))
        ' A file that fails drops its own documents only, whichever file is read first.
        P.Wczytaj_Folder({<ROOT><DOKUMENTY_INNE_PRZYCHOD><DOKUMENT_INNY_PRZYCHOD><NUMER>D/1</NUMER></DOKUMENT_INNY_PRZYCHOD></DOKUMENTY_INNE_PRZYCHOD></ROOT>,
                          <ROOT><DOKUMENTY_INNE_PRZYCHOD><DOKUMENT_INNY_PRZYCHOD><NUMER>D/2</NUMER></DOKUMENT_INNY_PRZYCHOD><DOKUMENT_INNY_PRZYCHOD><TERMIN>jutro</TERMIN></DOKUMENT_INNY_PRZYCHOD></DOKUMENTY_INNE_PRZYCHOD></ROOT>},
                         ("Błąd dekodowania danych pliku XML", "OK", Nothing))
        ' Only D/1 remains, because D/2 shares its file with the document whose TERMIN fails.
        Assert.Equal(1, P.UI(Function() P.Okno.DGV.Rows.Count))
        Assert.Equal("D/1", _Dokumenty.Dokumenty_EDK.Single.NrDokumentu)
    End Sub
End Class
