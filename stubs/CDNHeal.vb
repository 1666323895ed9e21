' Stand-in for Optima's COM objects, namespace CDNHeal: contractors (cdn.Kontrahenci), payment
' forms (cdn.FormyPlatnosci) and currencies (cdn.Waluty), rows of the local PostgreSQL database.
Imports CDNBase

Namespace CDNHeal
    Public Class Kontrahent
        Inherits Obiekt

        Public ReadOnly NumerNIP As NumerNIP
        Public ReadOnly Adres As Adres

        Public Sub New()
            MyBase.New("cdn.Kontrahenci", "Knt_KntID")
            NumerNIP = New NumerNIP With {.Kontrahent = Me}
            Adres = New Adres With {.Kontrahent = Me}
        End Sub

        ''' <summary>
        ''' 1, the type of a contractor, for the record that it is the subject of.
        ''' </summary>
        Public ReadOnly Property PodmiotTyp As Integer
            Get
                Return 1
            End Get
        End Property

        Public Property Akronim As String
            Get
                Return Tekst("Knt_Kod")
            End Get
            Set(value As String)
                Ustaw("Knt_Kod", value)
            End Set
        End Property

        Public WriteOnly Property Nazwa1 As String
            Set(value As String)
                Ustaw("Knt_Nazwa1", value)
            End Set
        End Property

        Public WriteOnly Property Nazwa2 As String
            Set(value As String)
                Ustaw("Knt_Nazwa2", value)
            End Set
        End Property

        Public WriteOnly Property Nazwa3 As String
            Set(value As String)
                Ustaw("Knt_Nazwa3", value)
            End Set
        End Property

        ''' <summary>
        ''' The NIP as written. Setting it also stores Nip, the same without dashes and spaces.
        ''' </summary>
        Public Property NipE As String
            Get
                Return Tekst("Knt_NipE")
            End Get
            Set(value As String)
                Ustaw("Knt_NipE", value)
                Ustaw("Knt_Nip", (value & "").Replace("-", "").Replace(" ", ""))
            End Set
        End Property

        Public ReadOnly Property Nip As String
            Get
                Return Tekst("Knt_Nip")
            End Get
        End Property

        Public Property KrajISO As String
            Get
                Return Tekst("Knt_KrajISO")
            End Get
            Set(value As String)
                Ustaw("Knt_KrajISO", value)
            End Set
        End Property

        Public WriteOnly Property Finalny As Integer
            Set(value As Integer)
                Ustaw("Knt_Finalny", value)
            End Set
        End Property

        Public WriteOnly Property Export As Integer
            Set(value As Integer)
                Ustaw("Knt_Export", value)
            End Set
        End Property
    End Class

    Public Class KontrahentClass
        Inherits Kontrahent
    End Class

    Public Class NumerNIP
        Friend Kontrahent As Kontrahent

        Public Property NIPKraj As String
            Get
                Return Kontrahent.Tekst("Knt_NipKraj")
            End Get
            Set(value As String)
                Kontrahent.Ustaw("Knt_NipKraj", value)
            End Set
        End Property

        Public WriteOnly Property NipE As String
            Set(value As String)
                Kontrahent.NipE = value
            End Set
        End Property

        ''' <summary>
        ''' 1 for a valid NIP and 0 otherwise: the Polish check digit where Kraj is "" or PL, a NIP
        ''' that is not empty elsewhere.
        ''' </summary>
        Public Function SprawdzNIP(ByVal Kraj As String, ByVal Nip As String) As Integer
            Nip = (Nip & "").Replace("-", "").Replace(" ", "")
            If (Kraj & "").Trim.ToUpper <> "" And (Kraj & "").Trim.ToUpper <> "PL" Then Return If(Nip <> "", 1, 0)
            If Not Text.RegularExpressions.Regex.IsMatch(Nip, "^[0-9]{10}$") Then Return 0
            Dim Wagi = {6, 5, 7, 2, 3, 4, 5, 6, 7}
            Dim Suma = 0
            For i = 0 To 8
                Suma += Wagi(i) * Val(Nip(i))
            Next
            Return If(Suma Mod 11 = Val(Nip(9)), 1, 0)
        End Function
    End Class

    Public Class Adres
        Friend Kontrahent As Kontrahent

        Public WriteOnly Property Ulica As String
            Set(value As String)
                Kontrahent.Ustaw("Knt_Ulica", value)
            End Set
        End Property

        Public WriteOnly Property KodPocztowyZKreska As String
            Set(value As String)
                Kontrahent.Ustaw("Knt_KodPocztowy", value)
            End Set
        End Property

        Public WriteOnly Property Miasto As String
            Set(value As String)
                Kontrahent.Ustaw("Knt_Miasto", value)
            End Set
        End Property

        Public WriteOnly Property Kraj As String
            Set(value As String)
                Kontrahent.Ustaw("Knt_Kraj", value)
            End Set
        End Property
    End Class

    Public Class FormaPlatnosci
        Inherits Obiekt

        Public Sub New()
            MyBase.New("cdn.FormyPlatnosci", "FPl_FPlID")
        End Sub
    End Class

    Public Class Waluta
        Inherits Obiekt

        Public Sub New()
            MyBase.New("cdn.Waluty", "WNa_WNaID")
        End Sub

        Friend ReadOnly Property Symbol As String
            Get
                Return Tekst("WNa_Symbol")
            End Get
        End Property

        Friend ReadOnly Property Kurs As Decimal
            Get
                Return CDec(Pole("WNa_Kurs"))
            End Get
        End Property
    End Class
End Namespace
