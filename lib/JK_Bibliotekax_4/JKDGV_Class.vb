''' <summary>
''' Shows a list of objects in a DataGridView, one row an object and its properties as columns.
''' </summary>
Public Class JKDGV_Class
    Public Class Kolumny_Class
    End Class

    Public Enum DataSource_Type_Enum
        Obiekt_Klasy
    End Enum

    Public DGV As DataGridView

    ''' <summary>
    ''' Only DGV is kept, its rows sized to their text, which a fixed row height may cut off
    ''' where the system font is taller. The other arguments choose grid features that no job here
    ''' uses.
    ''' </summary>
    Public Sub New(ByVal DGV As DataGridView, ByVal Kolumny As Kolumny_Class, ByVal CheckBox_EditOnGrid As CheckBox, ByVal Parametr4 As Object, ByVal Parametr5 As Object, ByVal Parametr6 As Object, ByVal CheckBox_AutoSzukanie As CheckBox, ByVal Button_Odswiez As Button, ByVal Parametr9 As Boolean, ByVal Parametr10 As Object, ByVal Parametr11 As Object, ByVal Parametr12 As Object, ByVal Parametr13 As Object, ByVal Parametr14 As Object, ByVal DataSource_Type As DataSource_Type_Enum, ByVal Parametr16 As Object, ByVal Parametr17 As Object, ByVal Parametr18 As String, ByVal Parametr19 As String, ByVal Parametr20 As Boolean, ByVal Parametr21 As Integer, ByVal Parametr22 As Object, ByVal DataSource As Object)
        Me.DGV = DGV
        DGV.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
    End Sub

    ''' <summary>
    ''' Shows Dane, one row an item, or no rows for Nothing.
    ''' </summary>
    Public Sub Odswiez_DGV(ByVal Opcja1 As Boolean, ByVal Dane As Object, ByVal Opcja3 As Boolean)
        DGV.DataSource = Dane
    End Sub

    ''' <summary>
    ''' Clears any filter on the grid's rows, so that every row is shown.
    ''' </summary>
    Public Sub Usun_Filtry_DGV()
        For Each Wiersz As DataGridViewRow In DGV.Rows
            Wiersz.Visible = True
        Next
    End Sub
End Class
