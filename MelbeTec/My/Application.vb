Namespace My
    ''' <summary>
    ''' Start of the program: Form1 is the main window.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MelbeTec.Form1
        End Sub
    End Class
End Namespace
