' Stand-in for Optima's COM objects, namespace CDNRVAT: the additional record (EDK), a row of
' cdn.EwidencjeDodatkowe in the local PostgreSQL database.
Imports CDNBase
Imports Npgsql

Namespace CDNRVAT
    Public Class EwidencjaDodatkowa
        Inherits Obiekt

        Private _Waluta As CDNHeal.Waluta

        ''' <summary>
        ''' The contractor that the record is for. PodID holds its ID.
        ''' </summary>
        Public Podmiot As CDNHeal.Kontrahent

        Public Sub New()
            MyBase.New("cdn.EwidencjeDodatkowe", "EDO_ID")
        End Sub

        Public WriteOnly Property PodmiotTyp As Integer
            Set(value As Integer)
                Ustaw("EDO_PodmiotTyp", value)
            End Set
        End Property

        Public Property PodID As Integer
            Get
                Return CInt(If(Pole("EDO_PodID"), 0))
            End Get
            Set(value As Integer)
                Ustaw("EDO_PodID", value)
            End Set
        End Property

        Public WriteOnly Property NipE As String
            Set(value As String)
                Ustaw("EDO_NipE", value)
            End Set
        End Property

        Public Property NumerObcy As String
            Get
                Return Tekst("EDO_NumerObcy")
            End Get
            Set(value As String)
                Ustaw("EDO_NumerObcy", value)
            End Set
        End Property

        Public Property Typ As Integer
            Get
                Return CInt(If(Pole("EDO_Typ"), 0))
            End Get
            Set(value As Integer)
                Ustaw("EDO_Typ", value)
            End Set
        End Property

        Public WriteOnly Property Rejestr As String
            Set(value As String)
                Ustaw("EDO_Rejestr", value)
            End Set
        End Property

        Public WriteOnly Property DataDok As Date
            Set(value As Date)
                Ustaw("EDO_DataDok", value)
            End Set
        End Property

        Public WriteOnly Property DataWys As Date
            Set(value As Date)
                Ustaw("EDO_DataWys", value)
            End Set
        End Property

        Public WriteOnly Property DataOpe As Date
            Set(value As Date)
                Ustaw("EDO_DataOpe", value)
            End Set
        End Property

        Public WriteOnly Property Termin As Date
            Set(value As Date)
                Ustaw("EDO_Termin", value)
            End Set
        End Property

        Public WriteOnly Property FormaPlatnosci As CDNHeal.FormaPlatnosci
            Set(value As CDNHeal.FormaPlatnosci)
                Ustaw("EDO_FPlID", value.ID)
            End Set
        End Property

        ''' <summary>
        ''' The currency. Until it is set the record keeps the table's default, PLN.
        ''' </summary>
        Public Property Waluta As CDNHeal.Waluta
            Get
                Return _Waluta
            End Get
            Set(value As CDNHeal.Waluta)
                _Waluta = value
                Ustaw("EDO_Waluta", value.Symbol)
            End Set
        End Property

        Public Property KwotaRazem As Decimal
            Get
                Return CDec(If(Pole("EDO_KwotaRazem"), 0D))
            End Get
            Set(value As Decimal)
                Ustaw("EDO_KwotaRazem", value)
            End Set
        End Property

        Public WriteOnly Property KwotaRazemSys As Decimal
            Set(value As Decimal)
                Ustaw("EDO_KwotaRazemSys", value)
            End Set
        End Property

        ''' <summary>
        ''' After a change of currency, sets KwotaRazemSys from KwotaRazem at the currency's rate.
        ''' </summary>
        Public Sub PrzeliczPoZmianieWaluty(ByVal Pole_Zmienione As String)
            KwotaRazemSys = Math.Round(KwotaRazem * Waluta.Kurs, 2)
        End Sub

        ''' <summary>
        ''' "" when no saved record has the same NumerObcy, PodID and Typ, otherwise their IDs.
        ''' </summary>
        Public Function SprawdzDuplikatEwidencji(ByVal Tryb As Integer) As String
            Dim Duplikaty As New List(Of String)
            Using Baza As New NpgsqlConnection(Sesja.Polaczenie), Zapytanie As New NpgsqlCommand("SELECT EDO_ID FROM cdn.EwidencjeDodatkowe WHERE EDO_NumerObcy = @numer AND EDO_PodID = @podid AND EDO_Typ = @typ ORDER BY EDO_ID", Baza)
                Baza.Open()
                Zapytanie.Parameters.AddWithValue("numer", NumerObcy)
                Zapytanie.Parameters.AddWithValue("podid", PodID)
                Zapytanie.Parameters.AddWithValue("typ", Typ)
                Using Wiersze = Zapytanie.ExecuteReader()
                    While Wiersze.Read()
                        Duplikaty.Add("ID " & Wiersze.GetInt32(0))
                    End While
                End Using
            End Using
            Return String.Join(", ", Duplikaty)
        End Function
    End Class
End Namespace
