Imports System.Diagnostics
Imports System.Reflection

''' <summary>
''' Runs the program's own window code in a child process started from this folder, where
''' Application.StartupPath holds MelbeTec.lng, with the EEP stand-in of stubs/EEP. The parent
''' side starts the stand-in and the child; the child side (Main) runs one method of Ablaeufe on
''' its own UI thread and answers the modal dialogs the program opens.
''' </summary>
Public Module Oberflaeche

    Public ReadOnly EEP_Home As String = Path.Combine(Path.GetTempPath(), "mt_eep")
    Public ReadOnly Registry As String = Path.Combine(EEP_Home, "registry")

    Private Function Wurzel() As String
        Dim Ordner = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(Ordner, "stubs"))
            Ordner = Path.GetDirectoryName(Ordner.TrimEnd("/"c))
        Loop
        Return Ordner
    End Function

    Private Function Prozess(Programm As String, Argumente As String, Optional RegistryPfad As String = Nothing) As Process
        Dim Info As New ProcessStartInfo(Programm, Argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Info.EnvironmentVariables("EEP_HOME") = EEP_Home
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = If(RegistryPfad, Registry)
        If RegistryPfad IsNot Nothing Then Info.EnvironmentVariables("HOME") = RegistryPfad
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Directory.CreateDirectory(EEP_Home)
        Info.WorkingDirectory = EEP_Home
        Return Process.Start(Info)
    End Function

    ''' <summary>
    ''' "start" or "stop" of the EEP stand-in.
    ''' </summary>
    Public Sub EEP(Befehl As String)
        Prozess("bash", Path.Combine(Wurzel(), "stubs", "EEP", "eep11.sh") & " " & Befehl).WaitForExit()
    End Sub

    ''' <summary>
    ''' Short-lived processes that come and go (for about two minutes), as on a busy machine.
    ''' </summary>
    Public Function Unruhe() As Process
        Return Prozess("bash", "-c ""for i in $(seq 12000); do sleep 0.01; done""")
    End Function

    ''' <summary>
    ''' Runs Ablaeufe.(Name) in a child process while other processes come and go; gives its exit
    ''' code and everything it printed.
    ''' </summary>
    Public Function Kind(Name As String, Optional RegistryPfad As String = Nothing) As Tuple(Of Integer, String)
        Dim U = Unruhe()
        Dim P = Prozess("mono", """" & Assembly.GetExecutingAssembly().Location & """ " & Name, RegistryPfad)
        Dim Fehler = P.StandardError.ReadToEndAsync()
        Dim Ausgabe = P.StandardOutput.ReadToEnd()
        If Not P.WaitForExit(120000) Then P.Kill()
        U.Kill()
        Return Tuple.Create(P.ExitCode, Ausgabe & Fehler.Result)
    End Function

    <STAThread>
    Public Sub Main(Argumente() As String)
        Try
            Dim Methode = If(GetType(Ablaeufe).GetMethod(Argumente(0)), GetType(Registrierung).GetMethod(Argumente(0)))
            Methode.Invoke(Nothing, Nothing)
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Environment.Exit(1)
        End Try
        ' Closed forms keep Mono's finalizers from laying out their tool strips at exit.
        For Each Offen In Application.OpenForms.Cast(Of Form).ToList()
            Offen.Dispose()
        Next
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Hands the next modal form the program opens to Antwort, which fills and closes it. The
    ''' answer comes after Verzoegerung milliseconds (the file dialog needs some time first).
    ''' </summary>
    Public Sub Antworten(Antwort As Action(Of Form), Optional Verzoegerung As Integer = 100)
        Dim Uhr As New Timer With {.Interval = Verzoegerung}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                                 If Dialog Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Uhr.Dispose()
                                 Console.WriteLine("DIALOG " & Dialog.Text)
                                 Antwort(Dialog)
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box with _Ergebnis.
    ''' </summary>
    Public Sub Bestaetigen(Optional Ergebnis As DialogResult = DialogResult.Yes)
        Antworten(Sub(f) f.DialogResult = Ergebnis)
    End Sub

    ''' <summary>
    ''' Answers the next file dialog with the file name _Datei.
    ''' </summary>
    Public Sub DateiWaehlen(Datei As String)
        Antworten(Sub(f)
                      f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Datei
                      CType(f.AcceptButton, Button).PerformClick()
                  End Sub, 2000)
    End Sub

End Module
