' Lets the user pick one XML file, or every XML file at the top level of a folder, and reads each
' one with the text encoding named in the registry. It then walks the ROOT element to build an
' in-memory list of documents for a grid. Contractors from KONTRAHENCI go into the shared _Knt
' collection, and each document's NAZWA1 later looks up its PESEL there, so contractors must come
' before the documents that name them. The income and expense sections share one field mapping and
' differ only in register type. A file that fails to read or decode is reported and its documents
' removed, and the grid is refreshed once after all files.
Imports System.IO
Imports System.Xml
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.JK_NIP
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.Module_Form_Status
Module JK_ImportEDK_XML
    ''' <summary>
    ''' Grid wrapper that receives the parsed documents at the end of each run. This module only
    ''' calls it and never assigns it, so it must be set elsewhere before the import runs.
    ''' </summary>
    Public JKDGV As JKDGV_Class
    ''' <summary>
    ''' Source database id taken from BAZA_ZRD_ID elements in either document section. Each
    ''' occurrence overwrites the previous one, so after a multi-file run it holds the last value
    ''' seen.
    ''' </summary>
    Public BAZA_ZRD_ID As String
    ''' <summary>
    ''' Documents collected by the current run. It is recreated with an empty array at each start,
    ''' so the grid never shows documents from a previous run.
    ''' </summary>
    Public _Dokumenty As Dokumenty_EDK_Class = Nothing
    ''' <summary>
    ''' Contractor collection filled from KONTRAHENCI and queried by NAZWA1 while documents are
    ''' read. This module never creates or clears it, so it must exist before the import, and it
    ''' keeps contractors from earlier files and earlier runs.
    ''' </summary>
    Public _Knt As Podmioty_Class = Nothing
    ''' <summary>
    ''' Counts documents and top-level nodes since the last Application.DoEvents. All loops and all
    ''' files share it, so the UI is pumped once per 25 counted items overall, not once per file.
    ''' </summary>
    Public Licznik_Application_DoEvents As Integer = 0
    ''' <summary>
    ''' Progress indicator that is shown at the start of each file and hidden on success or on
    ''' either kind of failure.
    ''' </summary>
    Public JK_Progres As New JK_Progress
    ''' <summary>
    ''' _form is late-bound: it must expose Refresh and a Button_Zapisz with Text, Enabled and
    ''' Refresh, and this is checked only at run time. The button is disabled here and enabled again
    ''' only after a file decodes without error.
    ''' </summary>
    Public Sub JK_ImportEDK_XML_Wczytaj_PLIK_XML(_form As Object)

        Generuj_New_STAT_Identyfikator()
        _form.Button_Zapisz.Text = "Rozpocznij import"
        _form.Button_Zapisz.Enabled = False
        Dim lista_plikow As New List(Of String)
        ' Form1.CheckBox1 chooses the mode. Unchecked picks a single file; checked imports every
        ' .xml file directly inside a chosen folder.
        If Form1.CheckBox1.Checked = False Then
            ' Create a new instance of the dialog
            Dim dlg = New OpenFileDialog()
            dlg.Filter = "Plik XML|*.xml"
            ' FileName is preset to the filter text, so a cancelled dialog leaves it as "*.xml"
            ' and the list stays empty. The dialog result itself is not checked.
            dlg.FileName = "*.xml"
            dlg.ShowDialog()
            ' Let's see what result was requested
            If dlg.FileName <> "*.xml" Then
                lista_plikow.Add(dlg.FileName)
            End If
        Else
            Dim dlg_folder = New FolderBrowserDialog()
            dlg_folder.ShowNewFolderButton = False
            ' The start folder comes from the registry entry written below on every confirmed
            ' choice, with an empty default when the entry is missing.
            dlg_folder.SelectedPath = Rejestr_Odczytaj_DopiszJakNieMa("Ostatnia sciezka", "").ToString.Trim
            If dlg_folder.ShowDialog = DialogResult.OK Then
                Rejestr_Zapisz("Ostatnia sciezka", dlg_folder.SelectedPath, False)
                ' SearchTopLevelOnly skips subfolders. If the folder holds no .xml files, the list
                ' stays empty and the run only refreshes the grid with an empty collection.
                For Each plik In My.Computer.FileSystem.GetFiles(dlg_folder.SelectedPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                    lista_plikow.Add(plik)
                Next
            End If
        End If
        _form.Refresh()
        ' A fresh collection with an empty array lets its Length be read as 0 for the first file.
        _Dokumenty = New Dokumenty_EDK_Class
        _Dokumenty.Dokumenty_EDK = {}
        Dim str As String
        str = Rejestr_Odczytaj("Typ kodowania znaków", False).ToString.Trim()
        ' Tworzymy odpowiednie kodowanie do odczytu pliku
        Dim sr As StreamReader
        Dim str_odczyt As String
        ' The encoding name comes from the registry setting read above. GetEncoding throws for an
        ' unknown name, and because this line is outside both Try blocks, the whole import stops
        ' before any file is read.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(str)
        Licznik_Application_DoEvents = 0
        For Each plik In lista_plikow
            JK_Progres_Pokaz_Center_Form(_form, JK_Progres)
            ' The length before this file is the rollback point: on failure the array is cut back
            ' to this many entries. With 3 documents from earlier files and a failure midway
            ' through this one, indices 0 to 2 remain; with 0 before, ReDim to -1 leaves an empty
            ' array.
            Dim Liczba_Dokumentow As Integer = _Dokumenty.Dokumenty_EDK.Length
            ' The outer Try covers reading the file and parsing the XML. A missing or unreadable
            ' file or malformed XML is reported as a structure error, and the loop moves on to the
            ' next file.
            Try

                sr = New StreamReader(plik, enc)
                str_odczyt = sr.ReadToEnd()
                sr.Close()

                Dim XmlDoc As New XmlDocument
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched.
                XmlDoc.XmlResolver = Nothing
                ' The text was already decoded with the registry encoding, so an encoding
                ' declaration inside the XML does not decide how the bytes were read.
                XmlDoc.LoadXml(str_odczyt)
                ' The inner Try covers walking the tree, and a failure here is reported as a
                ' decoding error. Both failure paths hide the progress bar, reset the button text
                ' and drop this file's documents.
                Try
                    ' Only a top-level element named ROOT is processed, compared
                    ' case-insensitively like every name in this method. Other top-level nodes are
                    ' skipped but still count toward the DoEvents counter.
                    For Each element In XmlDoc
                        If TypeOf element Is XmlElement Then
                            If element.Name.ToUpper = "ROOT".ToUpper Then
                                For Each node In element
                                    If TypeOf node Is XmlElement Then
                                        If node.Name.ToUpper = "KONTRAHENCI".ToUpper Then
                                            ' The loop variable is typed XmlElement, so a
                                            ' non-element child such as an XML comment fails the
                                            ' cast and ends this file in the inner Catch. The same
                                            ' holds for every typed loop below.
                                            For Each kontrahent As XmlElement In node
                                                If kontrahent.Name.ToUpper = "KONTRAHENT".ToUpper Then
                                                    Dim _Kontrahent As New Podmiot
                                                    ' Of a contractor's children only ADRESY is read.
                                                    ' Inside it, each ADRES contributes NAZWA1 and
                                                    ' PESEL, so with several ADRES entries the last
                                                    ' value of each wins.
                                                    For Each knt_node As XmlElement In kontrahent
                                                        Select Case knt_node.Name.ToUpper
                                                            Case "ADRESY".ToUpper
                                                                For Each adres As XmlElement In knt_node
                                                                    Select Case adres.Name.ToUpper
                                                                        Case "ADRES".ToUpper
                                                                            For Each adres_node As XmlElement In adres
                                                                                Select Case adres_node.Name.ToUpper
                                                                                    Case "NAZWA1".ToUpper
                                                                                        _Kontrahent.Nazwa1 = adres_node.InnerText.Trim
                                                                                    Case "PESEL".ToUpper
                                                                                        _Kontrahent.PESEL = adres_node.InnerText.Trim
                                                                                End Select
                                                                            Next
                                                                    End Select
                                                                Next
                                                            Case Else
                                                                oo()
                                                        End Select
                                                    Next
                                                    ' Concatenating with "" turns a Nothing PESEL into
                                                    ' an empty string, so Trim cannot fail. Contractors
                                                    ' without a PESEL are not added.
                                                    If String.Concat(_Kontrahent.PESEL, "").Trim <> "" Then
                                                        _Knt.AddNew(_Kontrahent)
                                                    End If
                                                End If
                                            Next
                                        ElseIf node.Name.ToUpper = "DOKUMENTY_INNE_ROZCHOD".ToUpper Then
                                            ' BAZA_ZRD_ID and DOKUMENT_INNY_ROZCHOD may appear in
                                            ' any order and number among the section's children;
                                            ' each document element yields one entry.
                                            For Each nod1 As XmlElement In node
                                                Select Case nod1.Name.ToUpper
                                                    Case "BAZA_ZRD_ID".ToUpper
                                                        BAZA_ZRD_ID = nod1.InnerText.Trim
                                                    Case "DOKUMENT_INNY_ROZCHOD".ToUpper
                                                        Dim _Dokument As New Dokumenty_EDK_Class.Dokument_EDK_Class
                                                        ' Every document in this section ends as Rozchody,
                                                        ' with or without a TYP child.
                                                        _Dokument.TypRejestru = Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Rozchody
                                                        ' Children are applied in file order, so a repeated
                                                        ' element overwrites the earlier value. NUMER and
                                                        ' NUMER_OBCY are the exception: they accumulate.
                                                        For Each dok_node As XmlElement In nod1
                                                            Select Case dok_node.Name.ToUpper
                                                                Case "TYP".ToUpper
                                                                    _Dokument.TypRejestru = Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Rozchody
                                                                Case "REJESTR".ToUpper
                                                                    _Dokument.Rejestr = dok_node.InnerText.Trim
                                                                Case "DATA_WYSTAWIENIA".ToUpper
                                                                    _Dokument.DataWystawienia = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "DATA_WPLYWU".ToUpper
                                                                    oo()
                                                                Case "DATA_OPERACJI".ToUpper
                                                                    _Dokument.DataOperacji = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "TERMIN".ToUpper
                                                                    _Dokument.Termin = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "NUMER".ToUpper
                                                                    ' A new number is appended on its own line unless it
                                                                    ' equals the whole current value. NUMER "FV/1" then
                                                                    ' NUMER_OBCY "A-7" gives "FV/1", a newline, "A-7",
                                                                    ' and Trim drops the leading newline when the field
                                                                    ' started empty. A later "FV/1" no longer equals the
                                                                    ' two-line value, so it is appended again.
                                                                    If _Dokument.NrDokumentu <> dok_node.InnerText.Trim Then _Dokument.NrDokumentu = String.Concat(_Dokument.NrDokumentu, vbNewLine, dok_node.InnerText.Trim).Trim
                                                                Case "NUMER_OBCY".ToUpper
                                                                    If _Dokument.NrDokumentu <> dok_node.InnerText.Trim Then _Dokument.NrDokumentu = String.Concat(_Dokument.NrDokumentu, vbNewLine, dok_node.InnerText.Trim).Trim
                                                                Case "PODMIOT".ToUpper
                                                                    _Dokument.Podmiot.Kod = dok_node.InnerText.Trim
                                                                Case "NAZWA1".ToUpper
                                                                    _Dokument.Podmiot.Nazwa1 = dok_node.InnerText.Trim
                                                                    ' The PESEL comes from the _Knt contractor with the
                                                                    ' same NAZWA1. Only contractors read earlier can
                                                                    ' match: those from this file's KONTRAHENCI placed
                                                                    ' before this section, or from earlier files. What
                                                                    ' the lookup returns for an unknown name is decided
                                                                    ' by Podmioty_Class.
                                                                    _Dokument.Podmiot.PESEL = _Knt.OddajPodmiot_by_Nazwa1(_Dokument.Podmiot.Nazwa1).PESEL
                                                                Case "NAZWA2".ToUpper
                                                                    _Dokument.Podmiot.Nazwa2 = dok_node.InnerText.Trim
                                                                Case "NAZWA3".ToUpper
                                                                    _Dokument.Podmiot.Nazwa3 = dok_node.InnerText.Trim
                                                                Case "NIP_KRAJ".ToUpper
                                                                    _Dokument.Podmiot.Nip_Kraj = dok_node.InnerText.Trim
                                                                Case "NIP".ToUpper
                                                                    ' The country code from an earlier NIP_KRAJ is saved
                                                                    ' because splitting the NIP may overwrite Nip_Kraj.
                                                                    Dim Nip_Kraj_poprzedni As String = _Dokument.Podmiot.Nip_Kraj
                                                                    _Dokument.Podmiot.NIP_rozbij_na_NIP_i_kraj(dok_node.InnerText.Trim.Replace(" ", "").Replace("-", ""))
                                                                    ' The condition holds only when Nip_Kraj is not
                                                                    ' Nothing and blank; then the saved value is
                                                                    ' restored. With NIP_KRAJ "DE" and then NIP "123
                                                                    ' 456-78", the stripped "12345678" is split, and a
                                                                    ' blank resulting country becomes "DE" again. A
                                                                    ' Nothing result is kept, and a NIP_KRAJ after NIP
                                                                    ' simply overwrites.
                                                                    If (IsNothing(_Dokument.Podmiot.Nip_Kraj) OrElse _Dokument.Podmiot.Nip_Kraj.Trim <> "") = False Then
                                                                        _Dokument.Podmiot.Nip_Kraj = String.Concat(Nip_Kraj_poprzedni, "")
                                                                    End If
                                                                Case "KRAJ".ToUpper
                                                                    ' The country text is passed through
                                                                    ' JK_Oddaj_Kraj_UE_Nazwa before it is stored, rather
                                                                    ' than kept as written.
                                                                    _Dokument.Podmiot.Adres.Kraj = JK_Oddaj_Kraj_UE_Nazwa(dok_node.InnerText.Trim)
                                                                Case "ULICA".ToUpper
                                                                    _Dokument.Podmiot.Adres.Ulica = dok_node.InnerText.Trim
                                                                Case "NR_DOMU".ToUpper
                                                                    _Dokument.Podmiot.Adres.NrDomu = dok_node.InnerText.Trim
                                                                Case "NR_LOKALU".ToUpper
                                                                    _Dokument.Podmiot.Adres.NrLokalu = dok_node.InnerText.Trim
                                                                Case "MIASTO".ToUpper
                                                                    _Dokument.Podmiot.Adres.Miasto = dok_node.InnerText.Trim
                                                                Case "KOD_POCZTOWY".ToUpper
                                                                    _Dokument.Podmiot.Adres.KodPocztowy = dok_node.InnerText.Trim
                                                                Case "KATEGORIA".ToUpper
                                                                    _Dokument.Kategoria = dok_node.InnerText.Trim
                                                                Case "OPIS".ToUpper
                                                                    _Dokument.Kategoria_Opis = dok_node.InnerText.Trim
                                                                Case "FORMA_PLATNOSCI".ToUpper
                                                                    _Dokument.FormaPlatnosci = dok_node.InnerText.Trim
                                                                Case "WALUTA".ToUpper
                                                                    _Dokument.Waluta = dok_node.InnerText.Trim
                                                                ' KODY_JPK and ATRYBUTY have empty cases, so they
                                                                ' are ignored without reaching Case Else.
                                                                Case "KODY_JPK".ToUpper
                                                                Case "ATRYBUTY".ToUpper
                                                                Case "KWOTA_RAZEM".ToUpper
                                                                    ' Amounts and rates keep their text form with every
                                                                    ' dot replaced by a comma; for example, "1234.50"
                                                                    ' becomes "1234,50".
                                                                    _Dokument.Kwota_Wal = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "KWOTA_RAZEM_PLN".ToUpper
                                                                    _Dokument.Kwota = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "NOTOWANIE_WALUTY_ILE".ToUpper
                                                                    ' NOTOWANIE_WALUTY_ILE goes to KursMianownik and
                                                                    ' NOTOWANIE_WALUTY_ZA_ILE to KursLicznik, both with
                                                                    ' the same dot-to-comma change.
                                                                    _Dokument.KursMianownik = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "NOTOWANIE_WALUTY_ZA_ILE".ToUpper
                                                                    _Dokument.KursLicznik = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "DATA_KURSU".ToUpper
                                                                    _Dokument.DataKursu = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "GENERACJA_PLATNOSCI".ToUpper
                                                                    ' Only the trimmed text TAK, in any letter case,
                                                                    ' gives 1. Anything else, including an empty
                                                                    ' element, gives 0.
                                                                    _Dokument.Platnosci = IIf(dok_node.InnerText.Trim.ToUpper = "TAK", 1, 0)
                                                                Case Else
                                                                    oo()
                                                            End Select
                                                        Next
                                                        ' Yields to the message loop once per 25 counted
                                                        ' items, so the window keeps repainting during large
                                                        ' files.
                                                        Licznik_Application_DoEvents += 1
                                                        If Licznik_Application_DoEvents >= 25 Then
                                                            Licznik_Application_DoEvents = 0
                                                            Application.DoEvents()
                                                        End If
                                                        ' The document is added only after all its children
                                                        ' are read. If a child throws, this document is
                                                        ' never added, and the file's earlier documents are
                                                        ' removed in the Catch.
                                                        _Dokumenty.AddNew(_Dokument)
                                                    Case Else
                                                        oo()
                                                End Select
                                            Next
                                        ElseIf node.Name.ToUpper = "DOKUMENTY_INNE_PRZYCHOD".ToUpper Then
                                            ' Mirrors the expense section field for field. The
                                            ' only difference is that documents are marked
                                            ' Przychody, both before their children are read and
                                            ' again on TYP.
                                            For Each nod1 As XmlElement In node
                                                Select Case nod1.Name.ToUpper
                                                    Case "BAZA_ZRD_ID".ToUpper
                                                        BAZA_ZRD_ID = nod1.InnerText.Trim
                                                    Case "DOKUMENT_INNY_PRZYCHOD".ToUpper
                                                        Dim _Dokument As New Dokumenty_EDK_Class.Dokument_EDK_Class
                                                        _Dokument.TypRejestru = Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Przychody
                                                        For Each dok_node As XmlElement In nod1
                                                            Select Case dok_node.Name.ToUpper
                                                                Case "TYP".ToUpper
                                                                    _Dokument.TypRejestru = Dokumenty_EDK_Class.Dokument_EDK_Class._TypRejestru.Przychody
                                                                Case "REJESTR".ToUpper
                                                                    _Dokument.Rejestr = dok_node.InnerText.Trim
                                                                Case "DATA_WYSTAWIENIA".ToUpper
                                                                    _Dokument.DataWystawienia = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "DATA_WPLYWU".ToUpper
                                                                    oo()
                                                                Case "DATA_OPERACJI".ToUpper
                                                                    _Dokument.DataOperacji = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "TERMIN".ToUpper
                                                                    _Dokument.Termin = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "NUMER".ToUpper
                                                                    If _Dokument.NrDokumentu <> dok_node.InnerText.Trim Then _Dokument.NrDokumentu = String.Concat(_Dokument.NrDokumentu, vbNewLine, dok_node.InnerText.Trim).Trim
                                                                Case "NUMER_OBCY".ToUpper
                                                                    If _Dokument.NrDokumentu <> dok_node.InnerText.Trim Then _Dokument.NrDokumentu = String.Concat(_Dokument.NrDokumentu, vbNewLine, dok_node.InnerText.Trim).Trim
                                                                Case "PODMIOT".ToUpper
                                                                    _Dokument.Podmiot.Kod = dok_node.InnerText.Trim
                                                                Case "NAZWA1".ToUpper
                                                                    _Dokument.Podmiot.Nazwa1 = dok_node.InnerText.Trim
                                                                    _Dokument.Podmiot.PESEL = _Knt.OddajPodmiot_by_Nazwa1(_Dokument.Podmiot.Nazwa1).PESEL
                                                                Case "NAZWA2".ToUpper
                                                                    _Dokument.Podmiot.Nazwa2 = dok_node.InnerText.Trim
                                                                Case "NAZWA3".ToUpper
                                                                    _Dokument.Podmiot.Nazwa3 = dok_node.InnerText.Trim
                                                                Case "NIP_KRAJ".ToUpper
                                                                    _Dokument.Podmiot.Nip_Kraj = dok_node.InnerText.Trim
                                                                Case "NIP".ToUpper
                                                                    Dim Nip_Kraj_poprzedni As String = _Dokument.Podmiot.Nip_Kraj
                                                                    _Dokument.Podmiot.NIP_rozbij_na_NIP_i_kraj(dok_node.InnerText.Trim.Replace(" ", "").Replace("-", ""))
                                                                    ' The same blank-country restore as in the expense
                                                                    ' section; a NIP_KRAJ that comes after NIP still
                                                                    ' wins.
                                                                    If (IsNothing(_Dokument.Podmiot.Nip_Kraj) OrElse _Dokument.Podmiot.Nip_Kraj.Trim <> "") = False Then
                                                                        _Dokument.Podmiot.Nip_Kraj = String.Concat(Nip_Kraj_poprzedni, "")
                                                                    End If
                                                                Case "KRAJ".ToUpper
                                                                    _Dokument.Podmiot.Adres.Kraj = JK_Oddaj_Kraj_UE_Nazwa(dok_node.InnerText.Trim)
                                                                Case "ULICA".ToUpper
                                                                    _Dokument.Podmiot.Adres.Ulica = dok_node.InnerText.Trim
                                                                Case "NR_DOMU".ToUpper
                                                                    _Dokument.Podmiot.Adres.NrDomu = dok_node.InnerText.Trim
                                                                Case "NR_LOKALU".ToUpper
                                                                    _Dokument.Podmiot.Adres.NrLokalu = dok_node.InnerText.Trim
                                                                Case "MIASTO".ToUpper
                                                                    _Dokument.Podmiot.Adres.Miasto = dok_node.InnerText.Trim
                                                                Case "KOD_POCZTOWY".ToUpper
                                                                    _Dokument.Podmiot.Adres.KodPocztowy = dok_node.InnerText.Trim
                                                                Case "KATEGORIA".ToUpper
                                                                    _Dokument.Kategoria = dok_node.InnerText.Trim
                                                                Case "OPIS".ToUpper
                                                                    _Dokument.Kategoria_Opis = dok_node.InnerText.Trim
                                                                Case "FORMA_PLATNOSCI".ToUpper
                                                                    _Dokument.FormaPlatnosci = dok_node.InnerText.Trim
                                                                Case "WALUTA".ToUpper
                                                                    _Dokument.Waluta = dok_node.InnerText.Trim
                                                                Case "KODY_JPK".ToUpper
                                                                Case "ATRYBUTY".ToUpper
                                                                Case "KWOTA_RAZEM".ToUpper
                                                                    _Dokument.Kwota_Wal = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "KWOTA_RAZEM_PLN".ToUpper
                                                                    _Dokument.Kwota = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "NOTOWANIE_WALUTY_ILE".ToUpper
                                                                    _Dokument.KursMianownik = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "NOTOWANIE_WALUTY_ZA_ILE".ToUpper
                                                                    _Dokument.KursLicznik = dok_node.InnerText.Trim.Replace(".", ",")
                                                                Case "DATA_KURSU".ToUpper
                                                                    _Dokument.DataKursu = JK_Data_Parse(dok_node.InnerText.Trim, "")
                                                                Case "GENERACJA_PLATNOSCI".ToUpper
                                                                    _Dokument.Platnosci = IIf(dok_node.InnerText.Trim.ToUpper = "TAK", 1, 0)
                                                                Case Else
                                                                    oo()
                                                            End Select
                                                        Next
                                                        Licznik_Application_DoEvents += 1
                                                        If Licznik_Application_DoEvents >= 25 Then
                                                            Licznik_Application_DoEvents = 0
                                                            Application.DoEvents()
                                                        End If
                                                        _Dokumenty.AddNew(_Dokument)
                                                    Case Else
                                                        oo()
                                                End Select
                                            Next
                                        ElseIf node.Name.ToUpper = "REJESTRY_ZAKUPU_VAT".ToUpper Then
                                            ' REJESTRY_ZAKUPU_VAT and any other section under ROOT
                                            ' produce no documents.
                                            oo()
                                        Else
                                            oo()
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' Counted once per top-level node of the XML document, on top of the
                        ' per-document counting.
                        Licznik_Application_DoEvents += 1
                        If Licznik_Application_DoEvents >= 25 Then
                            Licznik_Application_DoEvents = 0
                            Application.DoEvents()
                        End If
                    Next
                    ' The count covers the whole collection, so with several files it shows the
                    ' running total of every file decoded so far.
                    _form.Button_Zapisz.Text = "Rozpocznij import, liczba dokumentów: " & _Dokumenty.Dokumenty_EDK.Length
                    _form.Button_Zapisz.Refresh()
                    ' Enabled only on this path. If a later file fails, the button stays as the
                    ' last successful file left it, or disabled if no file has succeeded.
                    _form.Button_Zapisz.Enabled = True
                    JK_Progres_Ukryj(JK_Progres)
                Catch ex As Exception
                    JK_Progres_Ukryj(JK_Progres)
                    ' Reports the exception message in a blocking error dialog before the file's
                    ' documents are rolled back.
                    JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Błąd dekodowania danych pliku XML", ex.Message, "", _Button_Ikona.Ok, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
                    _form.Button_Zapisz.Text = "Rozpocznij import"
                    ' A failure drops this file's documents only. Those of the other files stay.
                    ReDim Preserve _Dokumenty.Dokumenty_EDK(Liczba_Dokumentow - 1)
                End Try
            Catch ex As Exception
                JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Błąd struktury XML", "Błąd struktury XML " & ex.Message, "", _Button_Ikona.Ok, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
                _form.Button_Zapisz.Text = "Rozpocznij import"
                ' Failures caught here happen while reading or parsing, before this file adds any
                ' document, so the array keeps the length it had before the file.
                ReDim Preserve _Dokumenty.Dokumenty_EDK(Liczba_Dokumentow - 1)
            End Try
        Next
        ' Filters are cleared before the rows are replaced, so the freshly imported data is shown
        ' unfiltered.
        JKDGV.Usun_Filtry_DGV()
        ' The grid gets the whole collection at once, with no rows when no document was added.
        If IsNothing(_Dokumenty) OrElse IsNothing(_Dokumenty.Dokumenty_EDK) Then
            ' This branch passes Nothing instead of an array; the other arguments match the branch
            ' below.
            JKDGV.Odswiez_DGV(True, Nothing, False)
        Else
            JKDGV.Odswiez_DGV(True, _Dokumenty.Dokumenty_EDK, False)
        End If
    End Sub
End Module
