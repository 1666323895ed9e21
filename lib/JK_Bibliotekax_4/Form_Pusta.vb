''' <summary>
''' The base form of the program's windows: a status strip at the top with the item "Opcje", one at
''' the bottom for the status, and the options panel.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    ''' <summary>
    ''' The top strip, hidden until the form shows it.
    ''' </summary>
    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
    Public WithEvents TSB_Opcje As New ToolStripButton("Opcje")

    ''' <summary>
    ''' The bottom strip, with TSL_Status, the label that the form writes its progress into.
    ''' </summary>
    Public SS_Dolny As New StatusStrip
    Public TSL_Status As New ToolStripStatusLabel

    ''' <summary>
    ''' The options panel: one row for each parameter of MyApp_Par_Dodatkowe, and a button that
    ''' saves them.
    ''' </summary>
    Public _Form_Opcje As New Panel With {.Visible = False, .AutoSize = True, .BorderStyle = BorderStyle.FixedSingle, .BackColor = SystemColors.Control}
    Private ReadOnly Opcje_Tabela As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
    Public WithEvents Opcje_Zapisz As New Button With {.Text = "Zapisz", .AutoSize = True}

    Public Sub New()
        SS_Gorny.Items.Add(TSB_Opcje)
        SS_Dolny.Items.Add(TSL_Status)
        _Form_Opcje.Controls.Add(Opcje_Tabela)
        Controls.AddRange({_Form_Opcje, SS_Gorny, SS_Dolny})
    End Sub

    ''' <summary>
    ''' Fills the options panel with each parameter's value from the registry, in a list of its values
    ''' or in a text box, and shows the panel in front of the other controls.
    ''' </summary>
    Private Sub TSB_Opcje_Click(sender As Object, e As EventArgs) Handles TSB_Opcje.Click
        Opcje_Tabela.Controls.Clear()
        For Each Parametr In MyApp_Par_Dodatkowe.Parametry
            Dim Pole As Control
            If Parametr.Typ = MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ListaWartosci_ZbiorczoZKreskami Then
                Dim Lista As New ComboBox
                Lista.Items.AddRange(Parametr.Wartosci)
                Pole = Lista
            Else
                Pole = New TextBox
            End If
            Pole.Name = Parametr.Nazwa
            Pole.Width = 300
            Pole.Text = Rejestr_Odczytaj(Parametr.Nazwa, False)
            Opcje_Tabela.Controls.Add(New Label With {.Text = Parametr.Nazwa, .AutoSize = True})
            Opcje_Tabela.Controls.Add(Pole)
        Next
        Opcje_Tabela.Controls.Add(Opcje_Zapisz)
        _Form_Opcje.Visible = True
        _Form_Opcje.BringToFront()
    End Sub

    ''' <summary>
    ''' Writes the values of the options panel to the registry and hides the panel.
    ''' </summary>
    Private Sub Opcje_Zapisz_Click(sender As Object, e As EventArgs) Handles Opcje_Zapisz.Click
        For Each Parametr In MyApp_Par_Dodatkowe.Parametry
            Rejestr_Zapisz(Parametr.Nazwa, Opcje_Tabela.Controls(Parametr.Nazwa).Text, False)
        Next
        _Form_Opcje.Visible = False
    End Sub
End Class
