''' <summary>
''' The status window, where the import reports what it did.
''' </summary>
Public Module Module_Form_Status
    ''' <summary>
    ''' The status window, created by the first Form_Status_Dodaj_Opis.
    ''' </summary>
    Public Form_Status_Formatka As Form
    Private Form_Status_Opis As RichTextBox

    ''' <summary>
    ''' Shows the status window and adds Opis as a new line, coloured by its prefix: #C red, #Z
    ''' green, #P orange, #S grey. The prefix is not shown, and "|" starts a new line.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(ByVal Opis As String, ByVal Opcja2 As Boolean, ByVal Opcja3 As String, ByVal Opcja4 As Boolean, ByVal Opcja5 As Boolean)
        If Form_Status_Formatka Is Nothing OrElse Form_Status_Formatka.IsDisposed Then
            Form_Status_Opis = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
            Form_Status_Formatka = New Form With {.Text = "Status", .Size = New Size(700, 400)}
            Form_Status_Formatka.Controls.Add(Form_Status_Opis)
        End If
        Form_Status_Formatka.Show()
        Dim Kolor As Color = Color.Black
        Select Case Left(Opis, 2)
            Case "#C" : Kolor = Color.Red
            Case "#Z" : Kolor = Color.Green
            Case "#P" : Kolor = Color.Orange
            Case "#S" : Kolor = Color.Gray
        End Select
        If Kolor <> Color.Black Then Opis = Opis.Substring(2)
        Form_Status_Opis.SelectionStart = Form_Status_Opis.TextLength
        Form_Status_Opis.SelectionColor = Kolor
        Form_Status_Opis.AppendText(Opis.Replace("|", vbNewLine) & vbNewLine)
    End Sub

    ''' <summary>
    ''' Form_Status_Dodaj_Opis in a Debug build only.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis_Debug(ByVal Opis As String, ByVal Opcja2 As Boolean, ByVal Opcja3 As String, ByVal Opcja4 As Boolean)
#If DEBUG Then
        Form_Status_Dodaj_Opis(Opis, Opcja2, Opcja3, Opcja4, False)
#End If
    End Sub

    ''' <summary>
    ''' Adds Opis followed by the exception's message to the status window.
    ''' </summary>
    Public Sub _Bledy_Obsluga_Komunikatow_Catch(ByVal Opis As String, ByVal ex As Exception, ByVal Tlo As _Tlo, ByVal Ikona As _Ikona)
        Form_Status_Dodaj_Opis(Opis & ex.Message, False, "", False, False)
    End Sub
End Module
