' Reads documents from XML through a library routine and writes each one as an additional-records
' entry (CDN.EwidencjeDodatkowe) in the accounting database, finding or creating its contractor on
' the way. The constructor registers the extra settings and the connection, and Load then turns
' the stored settings into the flags that later steps read. The save button logs in and runs
' Dodaj_EDK_New. It looks each contractor up by NIP, PESEL or code, and falls back to
' Dodaj_KNT_New, which adds a new record or returns the !NIEOKREŚLONY! one. The contractor code
' keeps its own session in sesja_KNT, while the document loop saves through JK_OPT_Sesja.
Imports System.Xml
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Rozne
Imports JK_Bibliotekax_4.JK_Mapowania_FPL
Imports JK_Bibliotekax_4.JK_Data_Czas
Imports JK_Bibliotekax_4.JK_Unikalne_Klucze

Public Class Form1
    ''' <summary>
    ''' Holds the CDN.Kontrahenci collection of the latest sesja_KNT; Dodaj_KNT_New calls addNew on
    ''' it.
    ''' </summary>
    Dim Podmioty As Object
    ''' <summary>
    ''' Stays True until Form1_Load has finished, so handlers can tell start-up from user actions.
    ''' </summary>
    Public _load As Boolean = True
    ''' <summary>
    ''' Replaced by every call to Dodaj_KNT_New and Uzyj_KNT_Nieokreslony_New, so it always refers
    ''' to the session of the latest contractor lookup or creation.
    ''' </summary>
    Dim sesja_KNT As CDNBase.AdoSession
    ''' <summary>
    ''' Starts True and keeps that value unless the firm setting read in Load says otherwise.
    ''' </summary>
    Dim sprawdzanie_NIP As Boolean = True
    ''' <summary>
    ''' Load overwrites the default: the setting turns this on only when its trimmed value is "TAK",
    ''' compared without case.
    ''' </summary>
    Public _Uzyj_Kodu_Jako_Akronimu As Boolean = False
    ''' <summary>
    ''' Load replaces this default from the registry, so it is True only when the stored value is
    ''' "Tak" in any case.
    ''' </summary>
    Private Czy_przepisywac_forme_platnoci_z_Kontrahenta As Boolean = True


    Public Sub New()

        InitializeComponent()

        ' The setting names registered here are also the registry keys that Form1_Load reads back,
        ' so the two strings must stay identical character for character.
        MyApp_Par_Dodatkowe.AddNew("Mapowanie formy płatności z pliku do formy płatności Optimy", "Zapłata gotówką^gotówka;")
        MyApp_Par_Dodatkowe.AddNew("Użyj kodu kontrahenta jako akronimu w Optimie <Tak/Nie>", "Nie", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ListaWartosci_ZbiorczoZKreskami, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy przepisywać formę płatnoći z Kontrahenta", "Nie", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ListaWartosci_ZbiorczoZKreskami, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Typ kodowania znaków", "UTF-8", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ListaWartosci_ZbiorczoZKreskami, {"UTF-8", "windows-1250"})

        ' The "KB;KP" string is the same one passed at login in Button_Zapisz_Click.
        Ustal_Connection(Me, True, "KB;KP", True)

        ' End stops the whole application, not just this form, when the connection setup leaves
        ' Tag False.
        If Me.Tag = False Then End

    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SS_Gorny.Visible = True 'pokazanie informacji 
        SS_Dolny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        JK_OPT_Wielofirmowosc(Me, False)

        My.Application.DoEvents()

        ' The grid is bound to the _Dokumenty object, the same collection that Dodaj_EDK_New walks
        ' through.
        JKDGV = New JKDGV_Class(DGV, New JKDGV_Class.Kolumny_Class, New CheckBox With {.Name = "CheckBox_EditOnGrid", .Checked = False}, Nothing, Nothing, Nothing, New CheckBox With {.Name = "CheckBox_AutoSzukanie", .Checked = True}, New Button With {.Name = "Button_Odswiez"}, True, Nothing, Nothing, Nothing, Nothing, Nothing, JKDGV_Class.DataSource_Type_Enum.Obiekt_Klasy, Nothing, Nothing, "", "", False, -1, Nothing, _Dokumenty)

        ' Any stored value other than "Tak", a blank included, turns the option off.
        _Uzyj_Kodu_Jako_Akronimu = Rejestr_Odczytaj("Użyj kodu kontrahenta jako akronimu w Optimie <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"
        Czy_przepisywac_forme_platnoci_z_Kontrahenta = Rejestr_Odczytaj("Czy przepisywać formę płatnoći z Kontrahenta", False).ToString.ToUpper.Trim = "TAK"
        Dim DT As DataTable

        ' Only the value "1" enables NIP checking and any other value disables it; when there is
        ' no row, the default of True is kept.
        DT = Tabela_Select("Fir_Wartosc", "cdn.Firma", "fir_numer=1494", "", False, 0)
        If DT.Rows.Count > 0 Then sprawdzanie_NIP = IIf(DT.Rows(0)("Fir_Wartosc") = "1", True, False)

        _load = False
        TSL_Status.Visible = True
        TSL_Status.Text = ""
    End Sub
    ''' <summary>
    ''' Returns the contractor for a document with no match. That is !NIEOKREŚLONY! when chosen, on
    ''' error or with nothing to key a new record, otherwise a new record keyed by NIP, PESEL or code.
    ''' </summary>
    Public Function Dodaj_KNT_New(ByVal Podmiot As JK_Struktury.Podmiot) As CDNHeal.Kontrahent
        ' A placeholder only; every path below replaces it with a record loaded from or added to a
        ' session.
        Dim rKontrahent_KNT As CDNHeal.Kontrahent = New CDNHeal.KontrahentClass
        Dim Nazwa_Kraju_UE As String

        If RadioButton_Nieokreslony.Checked = True Then
            'Uzycie kontrahenta !NIEOKREŚLONY!
            Form_Status_Dodaj_Opis("#PUżyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
            rKontrahent_KNT = Uzyj_KNT_Nieokreslony_New(rKontrahent_KNT, Podmiot)
            Return rKontrahent_KNT
        End If

        Try

            sesja_KNT = JK_OPT_Login.CreateSession
            Podmioty = sesja_KNT.CreateObject("CDN.Kontrahenci")
            ' The record with ID 1 is loaded only to get a NumerNIP object, whose SprawdzNIP
            ' validates the country and number; a result of 0 counts as an invalid NIP.
            rKontrahent_KNT = Podmioty.Item(" Knt_KntID = 1 ")


            Dim KNT_OK As Boolean = True
            If sprawdzanie_NIP = True Then
                If rKontrahent_KNT.NumerNIP.SprawdzNIP(Podmiot.Nip_Kraj, Podmiot.Nip) = 0 Then
                    Form_Status_Dodaj_Opis("#PBłędny NIP: " & Podmiot.Nip_Pelny & " !|Akronimem kontrahenta będzie: " & IIf(_Uzyj_Kodu_Jako_Akronimu, IIf(Podmiot.Kod.Trim <> "", Podmiot.Kod.Trim, "!NIEOKREŚLONY!"), "!NIEOKREŚLONY!"), False, "", False, False)
                    KNT_OK = False
                End If
            End If

            ' A NIP record is added only when the NIP is non-blank and passed the check, or the
            ' check is off. Example: Nip_Kraj "DE" with Nip "123" gives the Akronim "DE123", while
            ' "PL" with "123" gives just "123".
            If KNT_OK And Podmiot.Nip.Trim <> "" Then
                rKontrahent_KNT = Podmioty.addNew
                rKontrahent_KNT.Akronim = IIf(Podmiot.Nip_Kraj <> "PL", Podmiot.Nip_Kraj, "") & Podmiot.Nip
                rKontrahent_KNT.NumerNIP.NIPKraj = IIf(Podmiot.Nip_Kraj <> "PL", Podmiot.Nip_Kraj, "")
                rKontrahent_KNT.NumerNIP.NipE = Podmiot.Nip
                rKontrahent_KNT.KrajISO = JK_NIP.JK_Oddaj_Kraj_UE_ISO(Podmiot.Adres.Kraj)
                rKontrahent_KNT.Finalny = 0

                'mapowanie kodów krajów z Unii Europejskiej
            Else
                ' The "PESEL:" prefix matches the code that Dodaj_EDK_New searches for, so the
                ' same person is found on the next document.
                If Podmiot.PESEL.Trim <> "" Then 'osoba fizyczna - PESEL
                    rKontrahent_KNT = Podmioty.addNew
                    rKontrahent_KNT.Akronim = "PESEL:" & Podmiot.PESEL

                ElseIf Podmiot.Kod.Trim <> "" Then
                    ' With only a code, a new record is added when codes are used as acronyms;
                    ' otherwise the shared !NIEOKREŚLONY! record is returned.
                    If _Uzyj_Kodu_Jako_Akronimu Then
                        rKontrahent_KNT = Podmioty.addNew
                    Else : Return Uzyj_KNT_Nieokreslony_New(rKontrahent_KNT, Podmiot)
                    End If
                    ' This branch runs only with the flag on and a non-blank code, so the
                    ' expression always yields the trimmed code.
                    rKontrahent_KNT.Akronim = IIf(_Uzyj_Kodu_Jako_Akronimu, IIf(Podmiot.Kod.Trim <> "", Podmiot.Kod.Trim, "!NIEOKREŚLONY!"), "!NIEOKREŚLONY!")
                    rKontrahent_KNT.NumerNIP.NIPKraj = IIf(Podmiot.Nip_Kraj <> "PL", Podmiot.Nip_Kraj, "")
                    rKontrahent_KNT.NumerNIP.NipE = Podmiot.Nip
                Else : Return Uzyj_KNT_Nieokreslony_New(rKontrahent_KNT, Podmiot)
                End If
                rKontrahent_KNT.KrajISO = JK_NIP.JK_Oddaj_Kraj_UE_ISO(Podmiot.Adres.Kraj)
                ' Records made from a PESEL or a code get Finalny 1, and NIP records get 0.
                rKontrahent_KNT.Finalny = 1
            End If

            ' A non-empty name is taken to mean that the NIP prefix is an EU country.
            Nazwa_Kraju_UE = JK_Bibliotekax_4.JK_NIP.JK_Oddaj_Kraj_UE_Nazwa((rKontrahent_KNT.NumerNIP.NIPKraj & "").Trim)

            ' Export is set from the country, the NIP and the EU name: foreign with a NIP and an
            ' EU name gives 3, foreign with a NIP and no EU name gives 1, foreign without a NIP
            ' but with an EU name gives 10, and Polish or blank gives 0. A foreign record with
            ' neither a NIP nor an EU name matches no branch and keeps its existing value.
            If rKontrahent_KNT.KrajISO.Trim.ToUpper <> "POLSKA" And rKontrahent_KNT.KrajISO.Trim.ToUpper <> "PL" And rKontrahent_KNT.Nip.Trim <> "" And Nazwa_Kraju_UE <> "" Then
                '3 - dla Kraje Unii Europejskiej z podanym VAT-ID/NIP/..                                    
                rKontrahent_KNT.Export = 3
            ElseIf rKontrahent_KNT.KrajISO.Trim.ToUpper <> "POLSKA" And rKontrahent_KNT.KrajISO.Trim.ToUpper <> "PL" And rKontrahent_KNT.Nip.Trim <> "" And Nazwa_Kraju_UE = "" Then
                '1 - dla będących podatnikami VAT w Polsce
                rKontrahent_KNT.Export = 1
            ElseIf rKontrahent_KNT.KrajISO.Trim.ToUpper <> "POLSKA" And rKontrahent_KNT.KrajISO.Trim.ToUpper <> "PL" And rKontrahent_KNT.Nip.Trim = "" And Nazwa_Kraju_UE <> "" Then
                '10 - dla osób prywatnych w krajach Unii Europejskiej
                rKontrahent_KNT.Export = 10
            ElseIf rKontrahent_KNT.KrajISO.Trim.ToUpper = "POLSKA" Or rKontrahent_KNT.KrajISO.Trim.ToUpper = "PL" Or rKontrahent_KNT.KrajISO.Trim = "" Then
                '0 - dla Kraje Polskiego
                rKontrahent_KNT.Export = 0
            End If


            rKontrahent_KNT.Nazwa1 = (Podmiot.Nazwa1 & "").Trim
            rKontrahent_KNT.Nazwa2 = (Podmiot.Nazwa2 & "").Trim
            rKontrahent_KNT.Nazwa3 = (Podmiot.Nazwa3 & "").Trim
            rKontrahent_KNT.Adres.Ulica = (Podmiot.Adres.Ulica & "").Trim
            rKontrahent_KNT.Adres.KodPocztowyZKreska = (Podmiot.Adres.KodPocztowy & "").Trim
            rKontrahent_KNT.Adres.Miasto = (Podmiot.Adres.Miasto & "").Trim
            rKontrahent_KNT.Adres.Kraj = (Podmiot.Adres.Kraj & "").Trim


            'Optimalizacja - nie przetwarzaj gdy jest pusty NIP albo PESEL - do dalszej obsługi

            If Podmiot.Nip_Pelny <> "" Then
                ' Saving depends on what the document carries, not on the branch taken above.
                ' After saving, the record is read again by Akronim through JK_OPT_Sesja, the
                ' session in which Dodaj_EDK_New saves the document, and quotes are doubled for
                ' the filter.
                sesja_KNT.Save()
                JK_Redukuj_Pamiec()
                Form_Status_Dodaj_Opis("#ZDodano kontrahenta: " & Podmiot.Kod & " , NIP: " & IIf(Podmiot.Nip_Kraj <> "PL", Podmiot.Nip_Kraj, "") & Podmiot.Nip, False, "", False, False)

                rKontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(rKontrahent_KNT.Akronim, "'", "''") & "'")
            ElseIf Podmiot.PESEL <> "" Then 'osoba fizyczna - PESEL
                ' Reached only when the full NIP is blank, so a record with both a NIP and a PESEL
                ' is saved just once, by the block above.
                sesja_KNT.Save()
                JK_Redukuj_Pamiec()
                Form_Status_Dodaj_Opis("#ZDodano kontrahenta: " & Podmiot.Kod & " , PESEL: " & Podmiot.PESEL, False, "", False, False)

                rKontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(rKontrahent_KNT.Akronim, "'", "''") & "'")
            End If

            ' The code-only record is saved here, since both earlier conditions can fail for it; a
            ' non-blank NIP skips this block.
            If _Uzyj_Kodu_Jako_Akronimu And Podmiot.Kod.Trim <> "" And Podmiot.Nip.Trim = "" Then
                sesja_KNT.Save()
                JK_Redukuj_Pamiec()
                Form_Status_Dodaj_Opis("#ZDodano kontrahenta: " & Podmiot.Nazwa1 & " , Kod: " & rKontrahent_KNT.Akronim, False, "", False, False)

                rKontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(rKontrahent_KNT.Akronim, "'", "''") & "'")
            End If
        Catch ex As Exception
            Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta: " & Podmiot.Nazwa1 & " , NIP: " & Podmiot.Nip_Pelny & "|Użyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
            Form_Status_Dodaj_Opis_Debug("#S      Błąd: " & ex.Message, False, "", False)
            rKontrahent_KNT = Uzyj_KNT_Nieokreslony_New(rKontrahent_KNT, Podmiot)
        End Try
        Return rKontrahent_KNT

    End Function
    ''' <summary>
    ''' The passed-in object is ignored. A new sesja_KNT loads !NIEOKREŚLONY! and overwrites its
    ''' NIP, names and address in memory without saving, and Dodaj_EDK_New later copies NipE from it
    ''' into the document.
    ''' </summary>
    Private Function Uzyj_KNT_Nieokreslony_New(ByVal rKontrahent_KNT As CDNHeal.Kontrahent, ByVal Podmiot As JK_Struktury.Podmiot) As CDNHeal.Kontrahent
        sesja_KNT = JK_OPT_Login.CreateSession
        rKontrahent_KNT = sesja_KNT.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='!NIEOKREŚLONY!'")

        rKontrahent_KNT.NipE = (Podmiot.Nip_Pelny & "").Trim
        rKontrahent_KNT.Nazwa1 = (Podmiot.Nazwa1 & "").Trim
        rKontrahent_KNT.Nazwa2 = (Podmiot.Nazwa2 & "").Trim
        rKontrahent_KNT.Nazwa3 = (Podmiot.Nazwa3 & "").Trim
        rKontrahent_KNT.Adres.Ulica = (Podmiot.Adres.Ulica & "").Trim
        rKontrahent_KNT.Adres.KodPocztowyZKreska = (Podmiot.Adres.KodPocztowy & "").Trim
        rKontrahent_KNT.Adres.Miasto = (Podmiot.Adres.Miasto & "").Trim
        Return rKontrahent_KNT
    End Function
    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
        ' The library routine receives the form itself and fills _Dokumenty.
        JK_ImportEDK_XML_Wczytaj_PLIK_XML(Me)
    End Sub
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click

        ' Brings an open status window to the front, so progress messages can be seen while
        ' saving.
        If Not IsNothing(Form_Status_Formatka) AndAlso Form_Status_Formatka.Visible Then Form_Status_Formatka.Select()

        ' The documents are written only after a successful login. This handler then leaves the
        ' button disabled, so a second click cannot write the same set again.
        If JK_CDN_Logowanie_OPT("KB;KP", ComboBox_Bazy_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) = True Then
            Dodaj_EDK_New()
            Button_Zapisz.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' Creates one record per loaded document. Each document gets a fresh JK_OPT_Sesja, a
    ''' contractor (found, or created by Dodaj_KNT_New), dates, payment form, currency and amounts.
    ''' The record is saved only when no duplicate is reported.
    ''' </summary>
    Public Sub Dodaj_EDK_New()
        Dim Token As Integer = 0

        ' With no documents loaded, only the status label is reset.
        If _Dokumenty.Dokumenty_EDK.Length > 0 Then
            Form_Status_Dodaj_Opis("Liczba dokumentów do przeniesienia: " & _Dokumenty.Dokumenty_EDK.Length, False, "", False, False)
            If _Czy_Wersja_Demo = True Then Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów.", False, "", False, False)
            Dim Mapowania_FPL As New Mapowania_FPL_Class

            For Each Dokument_EDK As JK_Struktury.Dokumenty_EDK_Class.Dokument_EDK_Class In _Dokumenty.Dokumenty_EDK
                ' Each document has its own Try, so a failure is reported and the loop moves on to
                ' the next document.
                Try

                    ' Token counts every document attempted, failed ones included, and the demo
                    ' limit counts them the same way.
                    Token += 1
                    Form_Status_Dodaj_Opis("(" & Token & " z " & _Dokumenty.Dokumenty_EDK.Length & ") " & "Generuję zapisy EDK dokument: " & Dokument_EDK.NrDokumentu & " dla kontrahenta: " & Dokument_EDK.Podmiot.Nazwa1, False, "", False, False)
                    TSL_Status.Text = "(" & Token & " z " & _Dokumenty.Dokumenty_EDK.Length & ") " & Dokument_EDK.NrDokumentu.Replace(ControlChars.CrLf, " : ") & ControlChars.CrLf & Dokument_EDK.Podmiot.Nazwa1
                    My.Application.DoEvents()

                    Try
                        ' A fresh session per document means an unsaved failed record does not
                        ' carry into the next save.
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession

                        Dim Kontrahent_KNT As CDNHeal.Kontrahent

                        Try
                            If Dokument_EDK.Podmiot.Nip_Pelny.Trim <> "" Then
                                ' The country clause is added only for a non-blank country other
                                ' than PL, so "DE"/"123" searches Knt_NipKraj='DE' and
                                ' Knt_Nip='123', while PL searches the number alone.
                                Kontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(IIf(Dokument_EDK.Podmiot.Nip_Kraj.Trim.ToUpper <> "PL" And Dokument_EDK.Podmiot.Nip_Kraj.Trim <> "", "Knt_NipKraj = '" & Replace(Dokument_EDK.Podmiot.Nip_Kraj, "'", "''") & "' and ", "") & " Knt_Nip='" & Replace(Dokument_EDK.Podmiot.Nip, "'", "''") & "' ")
                            ElseIf Dokument_EDK.Podmiot.PESEL.Trim <> "" Then '- osoba fizyczna
                                Kontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_Kod='PESEL:" & Replace(Dokument_EDK.Podmiot.PESEL, "'", "''") & "' ")
                            ElseIf _Uzyj_Kodu_Jako_Akronimu And Dokument_EDK.Podmiot.Kod.Trim <> "" Then
                                ' The code is the Akronim that Dodaj_KNT_New gives such a contractor.
                                Kontrahent_KNT = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item(" Knt_Kod='" & Replace(Dokument_EDK.Podmiot.Kod.Trim, "'", "''") & "' ")
                            Else
                                Form_Status_Dodaj_Opis_Debug("#P" & " (Odszukanie kontrahenta - pusty NIP i pusty PESEL)", False, "", False)
                                Kontrahent_KNT = Dodaj_KNT_New(Dokument_EDK.Podmiot)
                            End If
                        Catch ex As Exception
                            ' When a lookup throws, the contractor is created or substituted
                            ' instead of the document being skipped.
                            Form_Status_Dodaj_Opis_Debug("#PBłąd! (Odszukanie kontrahenta) => " & ex.Message, False, "", False)
                            Kontrahent_KNT = Dodaj_KNT_New(Dokument_EDK.Podmiot)
                        End Try

                        Dim EDK As CDNRVAT.EwidencjaDodatkowa


                        EDK = JK_OPT_Sesja.CreateObject("CDN.EwidencjeDodatkowe").AddNew


                        EDK.PodmiotTyp = Kontrahent_KNT.PodmiotTyp
                        EDK.PodID = Kontrahent_KNT.ID
                        ' The type, ID and object all come from the same contractor, so they stay
                        ' consistent.
                        EDK.Podmiot = Kontrahent_KNT

                        EDK.NipE = Kontrahent_KNT.NipE
                        EDK.NumerObcy = Dokument_EDK.NrDokumentu

                        EDK.Typ = Dokument_EDK.TypRejestru
                        EDK.Rejestr = Dokument_EDK.Rejestr

                        Try
                            ' The record date falls back to DataOperacji when DataZapisu is not a
                            ' date or is the default 0001-01-01.
                            If IsDate(Dokument_EDK.DataZapisu) AndAlso Format(Dokument_EDK.DataZapisu, "yyyy-MM-dd") <> "0001-01-01" Then
                                EDK.DataDok = CDate(Format(Dokument_EDK.DataZapisu, "yyyy-MM-dd"))
                            Else : EDK.DataDok = Dokument_EDK.DataOperacji
                            End If
                            EDK.DataWys = Dokument_EDK.DataWystawienia
                            EDK.DataOpe = Dokument_EDK.DataOperacji

                        Catch ex As Exception : _Bledy_Obsluga_Komunikatow_Catch("#CBłąd! => ", ex, JK_Funkcje_Graficzne._Tlo.Czerwone, JK_Funkcje_Graficzne._Ikona.Blad) : End Try

                        ' When copying from the contractor is on, this block is skipped and the
                        ' payment form is left as the record has it.
                        If Czy_przepisywac_forme_platnoci_z_Kontrahenta = False Then

                            If IsNothing(Dokument_EDK.FormaPlatnosci) = True Then
                                ' A document with no payment form gets "przelew".
                                EDK.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='przelew'")
                            Else

                                Dim Fpl As String = Mapowania_FPL.Oddaj_FplOptima_By_FplObca(Dokument_EDK.FormaPlatnosci)

                                ' A form that maps to "gotówka" is looked up by name with "_" and
                                ' BAZA_ZRD_ID appended, so "Gotówka" looks for "Gotówka_" followed
                                ' by that value.
                                If Fpl.Trim.ToUpper = "gotówka".ToUpper Then
                                    EDK.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Replace(Fpl, "'", "''") & "_" & BAZA_ZRD_ID & "'")
                                Else
                                    EDK.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Replace(Fpl, "'", "''") & "'")
                                End If

                            End If
                        End If

                        ' A currency is set only when it is non-blank and not PLN; the symbol is
                        ' upper-cased before the lookup, and the amounts are recalculated after
                        ' the change.
                        If IsNothing(Dokument_EDK.Waluta) = False AndAlso (Dokument_EDK.Waluta.Trim <> "" And Dokument_EDK.Waluta.Trim.ToUpper <> "PLN") Then
                            Dim Waluta_Element As CDNHeal.Waluta = JK_OPT_Sesja.CreateObject("CDN.Waluty").Item("WNa_Symbol='" & Replace(Dokument_EDK.Waluta.Trim.ToUpper, "'", "''") & "'")
                            EDK.Waluta = Waluta_Element
                            EDK.PrzeliczPoZmianieWaluty("Waluta")
                        End If
                        If IsDate(Dokument_EDK.Termin) AndAlso Format(Dokument_EDK.Termin, "yyyy-MM-dd") <> "0001-01-01" Then
                            EDK.Termin = Format(Dokument_EDK.Termin, "yyyy-MM-dd")
                        End If
                        ' Kwota_Wal goes into the currency total and Kwota into the system total.
                        EDK.KwotaRazem = Dokument_EDK.Kwota_Wal
                        EDK.KwotaRazemSys = Dokument_EDK.Kwota
                        ' An empty result means no duplicate; otherwise the clashing documents are
                        ' listed and the record is not saved.
                        Dim Duplikat As String = EDK.SprawdzDuplikatEwidencji(0)
                        If Duplikat = "" Then
                            JK_OPT_Sesja.Save()
                            JK_Redukuj_Pamiec()
                        Else
                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! - duplikacja z dokumentem(ami): " & Duplikat, False, "", False, False)
                        End If
                    Catch ex As Exception
                        ' The inner message is added when present, since it often carries the
                        ' database's own reason.
                        If Not IsNothing(ex.InnerException) Then

                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & ControlChars.CrLf & ex.Message & ControlChars.CrLf & ex.InnerException.Message & ControlChars.CrLf & Dokument_EDK.NrDokumentu, False, "", False, False)
                        Else
                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu EDK! " & ControlChars.CrLf & ex.Message & ControlChars.CrLf & Dokument_EDK.NrDokumentu, False, "", False, False)
                        End If

                    End Try
                    ' The check runs after the document is processed, so the demo stops after the
                    ' tenth attempt.
                    If Token >= 10 And _Czy_Wersja_Demo = True Then
                        Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów!", False, "", False, False)
                        Exit For
                    End If

                Catch ex As Exception
                    Form_Status_Dodaj_Opis("#CBłąd! => " & Dokument_EDK.NrDokumentu, False, "", False, False)
                End Try
            Next
            ' Logs out once, after all documents have been processed.
            Wylogowanie(Nothing, False)

            My.Application.DoEvents()
        End If

        TSL_Status.Visible = True
        TSL_Status.Text = ""

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Only the button caption changes here.
        If CheckBox1.Checked = True Then
            Button_Wczytaj.Text = "Wskaż folder plików XML"
        Else
            Button_Wczytaj.Text = "Otwórz plik XML"
        End If
    End Sub
End Class
