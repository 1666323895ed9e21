Imports System.IO
Imports System.Threading
Imports JK_Bibliotekax_4
Imports JK_ImportEDK_XML
Imports Npgsql

''' <summary>
''' Starts the program once, as My.Application starts it, on a thread of its own, and lets the tests
''' act on its window through that thread, as a user would.
''' </summary>
Public Class Program
    Implements IDisposable

    Public Okno As Form1

    Public Sub New()
        Baza("DELETE FROM cdn.EwidencjeDodatkowe; DELETE FROM cdn.Kontrahenci WHERE Knt_KntID > 1")
        Dim Watek As New Thread(Sub() Global.JK_ImportEDK_XML.My.MyApplication.Main(New String() {})) With {.IsBackground = True}
        Watek.SetApartmentState(ApartmentState.STA)
        Watek.Start()
        Do Until Okno IsNot Nothing AndAlso Okno.IsHandleCreated AndAlso Not Okno._load
            Thread.Sleep(200)
            Okno = Application.OpenForms.OfType(Of Form1).FirstOrDefault
        Loop
    End Sub

    Public Sub UI(ByVal Akcja As Action)
        Okno.Invoke(Akcja)
    End Sub

    Public Function UI(Of T)(ByVal Funkcja As Func(Of T)) As T
        Return Okno.Invoke(Funkcja)
    End Function

    ''' <summary>
    ''' Clicks Przycisk, then answers each window in turn: waits for the window of the title given,
    ''' runs its action on it and presses its button of the text given.
    ''' </summary>
    Public Sub Kliknij(ByVal Przycisk As Button, ParamArray Odpowiedzi As (Tytul As String, Przycisk As String, Przygotuj As Action(Of Form))())
        Dim Wynik = Okno.BeginInvoke(Sub() Przycisk.PerformClick())
        For Each Odpowiedz In Odpowiedzi
            Dim Dialog As Form = Nothing
            For i = 1 To 100
                Dialog = UI(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = Odpowiedz.Tytul))
                If Dialog IsNot Nothing Then Exit For
                Thread.Sleep(100)
            Next
            Assert.True(Dialog IsNot Nothing, "Brak okna " & Odpowiedz.Tytul)
            UI(Sub()
                   Odpowiedz.Przygotuj?.Invoke(Dialog)
                   Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = Odpowiedz.Przycisk).PerformClick()
               End Sub)
        Next
        Assert.True(Wynik.AsyncWaitHandle.WaitOne(60000), "Okno czeka na odpowiedź")
        Okno.EndInvoke(Wynik)
    End Sub

    ''' <summary>
    ''' Writes Pliki to a new folder and loads them with "Wskaż folder plików XML", whose dialog starts
    ''' from the folder used last, then answers Komunikaty.
    ''' </summary>
    Public Sub Wczytaj_Folder(ByVal Pliki As XElement(), ParamArray Komunikaty As (Tytul As String, Przycisk As String, Przygotuj As Action(Of Form))())
        Dim Folder = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Directory.CreateDirectory(Folder)
        For i = 0 To Pliki.Length - 1
            File.WriteAllText(Path.Combine(Folder, i & ".xml"), Pliki(i).ToString)
        Next
        Rejestr_Zapisz("Ostatnia sciezka", Folder, False)
        UI(Sub() Okno.CheckBox1.Checked = True)
        Kliknij(Okno.Button_Wczytaj, Komunikaty.Prepend(("Browse For Folder", "OK", Nothing)).ToArray)
    End Sub

    ''' <summary>
    ''' Loads Plik and presses "Rozpocznij import", with a new status window.
    ''' </summary>
    Public Sub Importuj(ByVal Plik As XElement)
        UI(Sub() Form_Status_Formatka?.Close())
        Wczytaj_Folder({Plik})
        UI(Sub() Okno.Button_Zapisz.PerformClick())
    End Sub

    Public ReadOnly Property Status As String
        Get
            Return UI(Function() Form_Status_Formatka.Controls(0).Text)
        End Get
    End Property

    ''' <summary>
    ''' Runs a query on the stand-in's database and returns its first value.
    ''' </summary>
    Public Function Baza(ByVal SQL As String) As Object
        Using Polaczenie As New NpgsqlConnection("Host=localhost;Database=optima;Username=optima;Password=optima"), Polecenie As New NpgsqlCommand(SQL, Polaczenie)
            Polaczenie.Open()
            Return Polecenie.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        UI(Sub() Okno.Close())
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class Program_Kolekcja
    Implements ICollectionFixture(Of Program)
End Class
