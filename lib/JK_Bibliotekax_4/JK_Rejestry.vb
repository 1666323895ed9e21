''' <summary>
''' The program's settings, kept in the registry under HKEY_CURRENT_USER\Software and the program's
''' name.
''' </summary>
Public Module JK_Rejestry
    Private Function Klucz_Programu() As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(ByVal Nazwa As String, ByVal Wartosc As String, ByVal Opcja As Boolean)
        Using Klucz = Klucz_Programu()
            Klucz.SetValue(Nazwa, Wartosc)
        End Using
    End Sub

    ''' <summary>
    ''' The stored value, or "" when there is none.
    ''' </summary>
    Public Function Rejestr_Odczytaj(ByVal Nazwa As String, ByVal Opcja As Boolean) As String
        Using Klucz = Klucz_Programu()
            Return Klucz.GetValue(Nazwa, "").ToString
        End Using
    End Function

    ''' <summary>
    ''' The stored value. When the key is missing, Domyslna is written first.
    ''' </summary>
    Public Function Rejestr_Odczytaj_DopiszJakNieMa(ByVal Nazwa As String, ByVal Domyslna As String) As String
        Using Klucz = Klucz_Programu()
            If Klucz.GetValue(Nazwa) Is Nothing Then Klucz.SetValue(Nazwa, Domyslna)
            Return Klucz.GetValue(Nazwa).ToString
        End Using
    End Function
End Module
