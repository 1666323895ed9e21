''' <summary>
''' The looks of messages, and the progress window.
''' </summary>
Public Module JK_Funkcje_Graficzne
    Public Enum _Tlo
        Blad
        Czerwone
    End Enum

    Public Enum _Ikona
        Blad
    End Enum

    Public Enum _Button_Ikona
        Brak
        Ok
    End Enum

    ''' <summary>
    ''' A small window with a running progress bar.
    ''' </summary>
    Public Class JK_Progress
        Inherits Form

        Public Sub New()
            Text = "Proszę czekać..."
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            ClientSize = New Size(300, 30)
            Controls.Add(New ProgressBar With {.Dock = DockStyle.Fill, .Style = ProgressBarStyle.Marquee})
        End Sub
    End Class

    ''' <summary>
    ''' Shows Progres centred over Forma.
    ''' </summary>
    Public Sub JK_Progres_Pokaz_Center_Form(ByVal Forma As Form, ByVal Progres As JK_Progress)
        Progres.Location = New Point(Forma.Left + (Forma.Width - Progres.Width) \ 2, Forma.Top + (Forma.Height - Progres.Height) \ 2)
        Progres.Show()
        Progres.Refresh()
    End Sub

    Public Sub JK_Progres_Ukryj(ByVal Progres As JK_Progress)
        Progres.Hide()
    End Sub
End Module
