''' <summary>
''' Messages to the user.
''' </summary>
Public Module Module_Komunikat
    ''' <summary>
    ''' Shows a modal message box with Tytul, Tresc and the icon for Ikona, and returns the button
    ''' pressed. The other arguments choose looks and buttons that no message here uses.
    ''' </summary>
    Public Function JK_Komunikat(ByVal Tlo As _Tlo, ByVal Ikona As _Ikona, ByVal Tytul As String, ByVal Tresc As String, ByVal Przycisk1_Tekst As String, ByVal Przycisk1_Ikona As _Button_Ikona, ByVal Przycisk2_Tekst As String, ByVal Przycisk2_Ikona As _Button_Ikona, ByVal Modalny As Boolean, ByVal Parametr10 As Integer, ByVal Domyslny As DialogResult, ByVal Parametr12 As Integer, ByVal Przycisk3_Tekst As String, ByVal Przycisk3_Ikona As _Button_Ikona, ByVal Wlasciciel As Object) As DialogResult
        Return MessageBox.Show(Tresc, Tytul, MessageBoxButtons.OK, If(Ikona = _Ikona.Blad, MessageBoxIcon.Error, MessageBoxIcon.None))
    End Function
End Module
