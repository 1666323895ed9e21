''' <summary>
''' Dates and times.
''' </summary>
Public Module JK_Data_Czas
    ''' <summary>
    ''' The date that Tekst holds, written as Format, or as yyyy-MM-dd when Format is empty. An empty
    ''' text gives the empty date 0001-01-01.
    ''' </summary>
    Public Function JK_Data_Parse(ByVal Tekst As String, ByVal Format As String) As Date
        If Tekst.Trim = "" Then Return Nothing
        Return Date.ParseExact(Tekst.Trim, If(Format = "", "yyyy-MM-dd", Format), Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
