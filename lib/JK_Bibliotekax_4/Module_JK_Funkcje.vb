Imports Npgsql

''' <summary>
''' The connection to the company's database and the login to Optima.
''' </summary>
Public Module Module_JK_Funkcje
    ''' <summary>
    ''' The licence flag. There is no licence key, so it stays True and the demo limit holds.
    ''' </summary>
    Public _Czy_Wersja_Demo As Boolean = True

    ''' <summary>
    ''' The connection that Ustal_Connection opens, and its string.
    ''' </summary>
    Private JK_Connection As NpgsqlConnection
    Private JK_Connection_String As String

    ''' <summary>
    ''' The login that JK_CDN_Logowanie_OPT sets, and the session that Form1 works through.
    ''' </summary>
    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ''' <summary>
    ''' Opens the connection whose string is the registry setting "Połączenie z bazą danych" (by
    ''' default the local database that stubs/ sets up) and sets Forma.Tag to True. On failure it
    ''' shows the reason and sets Tag to False.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal Forma As Form, ByVal Opcja2 As Boolean, ByVal Moduly As String, ByVal Opcja4 As Boolean)
        Try
            JK_Connection_String = Rejestr_Odczytaj_DopiszJakNieMa("Połączenie z bazą danych", "Host=localhost;Database=optima;Username=optima;Password=optima")
            JK_Connection = New NpgsqlConnection(JK_Connection_String)
            JK_Connection.Open()
            Forma.Tag = True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Błąd połączenia z bazą danych", ex.Message, "", _Button_Ikona.Ok, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
            Forma.Tag = False
        End Try
    End Sub

    ''' <summary>
    ''' SELECT Kolumny FROM Tabela, with WHERE and ORDER BY when they are given.
    ''' </summary>
    Public Function Tabela_Select(ByVal Kolumny As String, ByVal Tabela As String, ByVal Warunek As String, ByVal Sortowanie As String, ByVal Opcja5 As Boolean, ByVal Opcja6 As Integer) As DataTable
        Dim DT As New DataTable
        Using DA As New NpgsqlDataAdapter("SELECT " & Kolumny & " FROM " & Tabela & If(Warunek <> "", " WHERE " & Warunek, "") & If(Sortowanie <> "", " ORDER BY " & Sortowanie, ""), JK_Connection)
            DA.Fill(DT)
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Lists the companies of cdn.Bazy in Forma.ComboBox_Bazy_Wielofirmowosc, the first one selected.
    ''' </summary>
    Public Sub JK_OPT_Wielofirmowosc(ByVal Forma As Object, ByVal Opcja2 As Boolean)
        Dim Bazy As ComboBox = Forma.ComboBox_Bazy_Wielofirmowosc
        For Each Wiersz As DataRow In Tabela_Select("Baz_Nazwa", "cdn.Bazy", "", "Baz_BazID", False, 0).Rows
            Bazy.Items.Add(Wiersz("Baz_Nazwa"))
        Next
        If Bazy.Items.Count > 0 Then Bazy.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Logs in to the company chosen in Bazy and sets Login. On failure it shows the reason and
    ''' returns False.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(ByVal Moduly As String, ByVal Bazy As ComboBox, ByVal Aplikacja As CDNBase.Application, ByRef Login As CDNBase.Login, ByVal Opcja5 As Boolean, ByVal Opcja6 As Object, ByVal Opcja7 As Boolean) As Boolean
        Try
            Login = Aplikacja.Login(JK_Connection_String, Bazy.Text)
            Return True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Błąd logowania", ex.Message, "", _Button_Ikona.Ok, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ends the login and its session.
    ''' </summary>
    Public Sub Wylogowanie(ByVal Opcja1 As Object, ByVal Opcja2 As Boolean)
        JK_OPT_Sesja = Nothing
        JK_OPT_Login = Nothing
    End Sub

    ''' <summary>
    ''' A full garbage collection.
    ''' </summary>
    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Module
