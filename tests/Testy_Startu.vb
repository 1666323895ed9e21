Imports JK_Bibliotekax_4

<Collection("Program")>
Public Class Testy_Startu
    Private ReadOnly P As Program

    Public Sub New(ByVal P As Program)
        Me.P = P
    End Sub

    <Fact>
    Public Sub Start_laczy_sie_i_wymienia_firme()
        ' The list holds only the company named in cdn.Bazy, which the login test renames and then
        ' restores.
        Assert.Equal({"Firma demonstracyjna"}, P.UI(Function() P.Okno.ComboBox_Bazy_Wielofirmowosc.Items.Cast(Of String).ToArray))
        Assert.Equal("Firma demonstracyjna", P.UI(Function() P.Okno.ComboBox_Bazy_Wielofirmowosc.Text))
    End Sub

    <Fact>
    Public Sub Opcja_zapisana_w_panelu_wraca_z_rejestru()
        Const Nazwa = "Czy przepisywać formę płatnoći z Kontrahenta"
        Try
            P.UI(Sub()
                     P.Okno.TSB_Opcje.PerformClick()
                     ' Find with True searches nested controls by Name, and Single fails unless
                     ' exactly one control has this name.
                     Dim Pole = P.Okno._Form_Opcje.Controls.Find(Nazwa, True).Single
                     Assert.Equal("Nie", Pole.Text)
                     Pole.Text = "Tak"
                     P.Okno.Opcje_Zapisz.PerformClick()
                 End Sub)
            Assert.Equal("Tak", Rejestr_Odczytaj(Nazwa, False))
            Assert.False(P.UI(Function() P.Okno._Form_Opcje.Visible))
        Finally
            ' Putting Nie back keeps the check on the starting value true when the tests run
            ' again.
            Rejestr_Zapisz(Nazwa, "Nie", False)
        End Try
    End Sub
End Class
