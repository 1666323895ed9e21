' Stand-in for Optima's COM objects, namespace CDNBase: the application, its login and sessions.
' A session's collections read and write the tables of the local PostgreSQL database (schema cdn,
' stubs/optima.sql) in place of Optima's SQL Server.
Imports Npgsql

Namespace CDNBase
    ''' <summary>
    ''' Logs in to a company that cdn.Bazy lists.
    ''' </summary>
    Public Class Application
        Public Function Login(ByVal Polaczenie As String, ByVal Firma As String) As Login
            Using Baza As New NpgsqlConnection(Polaczenie), Zapytanie As New NpgsqlCommand("SELECT count(*) FROM cdn.Bazy WHERE Baz_Nazwa = @firma", Baza)
                Baza.Open()
                Zapytanie.Parameters.AddWithValue("firma", Firma)
                If CLng(Zapytanie.ExecuteScalar()) = 0 Then Throw New Exception("Nie ma firmy " & Firma & ".")
            End Using
            Return New Login With {.Polaczenie = Polaczenie}
        End Function
    End Class

    Public Class Login
        Friend Polaczenie As String

        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Polaczenie = Polaczenie}
        End Function
    End Class

    ''' <summary>
    ''' The objects that a session has loaded or added. Save writes those added or changed, in one
    ''' transaction.
    ''' </summary>
    Public Class AdoSession
        Friend Polaczenie As String
        Friend ReadOnly Obiekty As New List(Of Obiekt)

        ''' <summary>
        ''' The collection of "CDN.Kontrahenci", "CDN.EwidencjeDodatkowe", "CDN.FormyPlatnosci" or
        ''' "CDN.Waluty", kept in the table of the same name in schema cdn.
        ''' </summary>
        Public Function CreateObject(ByVal Nazwa As String) As Object
            Return New Kolekcja With {.Sesja = Me, .Tabela = Nazwa.Replace("CDN.", "cdn.")}
        End Function

        Public Sub Save()
            Using Baza As New NpgsqlConnection(Polaczenie)
                Baza.Open()
                Using Transakcja = Baza.BeginTransaction()
                    For Each Obiekt In Obiekty
                        Obiekt.Zapisz(Baza)
                    Next
                    Transakcja.Commit()
                End Using
            End Using
        End Sub
    End Class

    Public Class Kolekcja
        Friend Sesja As AdoSession
        Friend Tabela As String

        ''' <summary>
        ''' The object of the first row that Warunek, an SQL condition, selects. It throws when none
        ''' does.
        ''' </summary>
        Public Function Item(ByVal Warunek As String) As Object
            Dim DT As New DataTable
            Using DA As New NpgsqlDataAdapter("SELECT * FROM " & Tabela & " WHERE " & Warunek & " LIMIT 1", Sesja.Polaczenie)
                DA.Fill(DT)
            End Using
            If DT.Rows.Count = 0 Then Throw New Exception("Nie znaleziono w " & Tabela & ": " & Warunek)
            Dim Obiekt = Dodaj()
            For Each Kolumna As DataColumn In DT.Columns
                Obiekt.Pola(Kolumna.ColumnName) = If(IsDBNull(DT.Rows(0)(Kolumna)), Nothing, DT.Rows(0)(Kolumna))
            Next
            Return Obiekt
        End Function

        Public Function AddNew() As Object
            Dim Obiekt = Dodaj()
            Obiekt.Nowy = True
            Return Obiekt
        End Function

        Private Function Dodaj() As Obiekt
            Dim Obiekt As Obiekt
            Select Case Tabela.ToLower
                Case "cdn.kontrahenci" : Obiekt = New CDNHeal.Kontrahent
                Case "cdn.ewidencjedodatkowe" : Obiekt = New CDNRVAT.EwidencjaDodatkowa
                Case "cdn.formyplatnosci" : Obiekt = New CDNHeal.FormaPlatnosci
                Case Else : Obiekt = New CDNHeal.Waluta
            End Select
            Obiekt.Sesja = Sesja
            Sesja.Obiekty.Add(Obiekt)
            Return Obiekt
        End Function
    End Class

    ''' <summary>
    ''' A row of Tabela: its columns by name, those changed since it was read, and whether it is new.
    ''' </summary>
    Public MustInherit Class Obiekt
        Friend ReadOnly Pola As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Zmienione As New List(Of String)
        Friend Nowy As Boolean
        Friend Sesja As AdoSession
        Private ReadOnly Tabela As String, Klucz As String

        Protected Sub New(ByVal Tabela As String, ByVal Klucz As String)
            Me.Tabela = Tabela
            Me.Klucz = Klucz
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return CInt(If(Pole(Klucz), 0))
            End Get
        End Property

        Friend Function Pole(ByVal Nazwa As String) As Object
            Return If(Pola.ContainsKey(Nazwa), Pola(Nazwa), Nothing)
        End Function

        Friend Function Tekst(ByVal Nazwa As String) As String
            Return CStr(Pole(Nazwa)) & ""
        End Function

        Friend Sub Ustaw(ByVal Nazwa As String, ByVal Wartosc As Object)
            Pola(Nazwa) = Wartosc
            If Not Zmienione.Contains(Nazwa) Then Zmienione.Add(Nazwa)
        End Sub

        ''' <summary>
        ''' Inserts the row when it is new, or updates its changed columns.
        ''' </summary>
        Friend Sub Zapisz(ByVal Baza As NpgsqlConnection)
            If Zmienione.Count = 0 Then Return
            Using Polecenie As New NpgsqlCommand("", Baza)
                For Each Nazwa In Zmienione
                    Polecenie.Parameters.AddWithValue(Nazwa, If(Pola(Nazwa), DBNull.Value))
                Next
                If Nowy Then
                    Polecenie.CommandText = "INSERT INTO " & Tabela & " (" & String.Join(", ", Zmienione) & ") VALUES (@" & String.Join(", @", Zmienione) & ") RETURNING " & Klucz
                    Pola(Klucz) = Polecenie.ExecuteScalar()
                    Nowy = False
                Else
                    Polecenie.CommandText = "UPDATE " & Tabela & " SET " & String.Join(", ", Zmienione.Select(Function(n) n & " = @" & n)) & " WHERE " & Klucz & " = @" & Klucz
                    Polecenie.Parameters.AddWithValue(Klucz, ID)
                    Polecenie.ExecuteNonQuery()
                End If
            End Using
            Zmienione.Clear()
        End Sub
    End Class
End Namespace
