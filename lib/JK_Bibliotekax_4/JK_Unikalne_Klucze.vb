''' <summary>
''' Unique identifiers.
''' </summary>
Public Module JK_Unikalne_Klucze
    ''' <summary>
    ''' The identifier of the current load, renewed by Generuj_New_STAT_Identyfikator.
    ''' </summary>
    Public STAT_Identyfikator As String = ""

    Public Sub Generuj_New_STAT_Identyfikator()
        STAT_Identyfikator = Guid.NewGuid.ToString
    End Sub
End Module
