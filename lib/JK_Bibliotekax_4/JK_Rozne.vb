''' <summary>
''' Small helpers used across the program.
''' </summary>
Public Module JK_Rozne
    ''' <summary>
    ''' Encodes Tekst with Klucz: each byte of its UTF-8 form is XORed with the key's bytes in turn,
    ''' and the result is written as Base64. Only the encoding direction is written here.
    ''' </summary>
    Public Function JK_Kr(ByVal Tekst As String, ByVal Koduj As Boolean, ByVal Klucz As String) As String
        Dim Bajty = System.Text.Encoding.UTF8.GetBytes(Tekst)
        Dim Bajty_Klucza = System.Text.Encoding.UTF8.GetBytes(Klucz)
        If Bajty_Klucza.Length > 0 Then
            For i = 0 To Bajty.Length - 1
                Bajty(i) = Bajty(i) Xor Bajty_Klucza(i Mod Bajty_Klucza.Length)
            Next
        End If
        Return Convert.ToBase64String(Bajty)
    End Function

    ''' <summary>
    ''' Does nothing. It is called where an element is left unread and stands as a place for a
    ''' breakpoint.
    ''' </summary>
    Public Sub oo()
    End Sub
End Module
