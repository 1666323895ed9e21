Namespace My
    ''' <summary>
    ''' The program starts with Form1, the default instance that the rest of the code reads as Form1.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_ImportEDK_XML.Form1
        End Sub
    End Class
End Namespace
