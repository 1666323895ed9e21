''' <summary>
''' The mapping of payment forms named in the files to those of Optima.
''' </summary>
Public Module JK_Mapowania_FPL
    ''' <summary>
    ''' Reads the parameter "Mapowanie formy płatności z pliku do formy płatności Optimy", pairs
    ''' written "name in the file^name in Optima;".
    ''' </summary>
    Public Class Mapowania_FPL_Class
        Private ReadOnly Mapowania As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            For Each Para In Rejestr_Odczytaj("Mapowanie formy płatności z pliku do formy płatności Optimy", False).Split(";"c)
                Dim Nazwy = Para.Split("^"c)
                If Nazwy.Length = 2 Then Mapowania(Nazwy(0).Trim) = Nazwy(1).Trim
            Next
        End Sub

        ''' <summary>
        ''' The Optima name mapped to Fpl_Obca, or Fpl_Obca itself when it is not mapped.
        ''' </summary>
        Public Function Oddaj_FplOptima_By_FplObca(ByVal Fpl_Obca As String) As String
            Return If(Mapowania.ContainsKey(Fpl_Obca.Trim), Mapowania(Fpl_Obca.Trim), Fpl_Obca)
        End Function
    End Class
End Module
