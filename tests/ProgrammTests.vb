''' <summary>
''' The program's jobs, each run by Oberflaeche.Kind in its own process on the EEP stand-in.
''' </summary>
<Collection("EEP")>
Public Class ProgrammTests

    ''' <summary>
    ''' Each name is a method of Ablaeufe run by Kind in a child process; a nonzero exit code fails
    ''' the test with the child's output as message.
    ''' </summary>
    <Theory>
    <InlineData("Start")>
    <InlineData("Neues_Stellpult")>
    <InlineData("Kachel_waehlen_und_markieren")>
    <InlineData("Icons_setzen")>
    <InlineData("Spalten_und_Zeilen")>
    <InlineData("Zeilen_Minimum")>
    <InlineData("Kopieren_und_Einfuegen")>
    <InlineData("Ausschneiden_und_Loeschen")>
    <InlineData("Zoomen")>
    <InlineData("Tag_Wechseln_Regeln")>
    <InlineData("Gleise_zuordnen")>
    <InlineData("Signal_zuordnen")>
    <InlineData("Kamera_zuordnen")>
    <InlineData("Zuordnung_abbrechen")>
    <InlineData("Zuordnung_loeschen")>
    <InlineData("Zuordnung_Regeln")>
    <InlineData("Weiche_zeichnen")>
    <InlineData("Speichern_und_Oeffnen")>
    <InlineData("Hilfe")>
    Public Sub Ablauf(Name As String)
        EEP("start")
        Dim Ergebnis = Kind(Name)
        Assert.True(Ergebnis.Item1 = 0, Ergebnis.Item2)
    End Sub

    <Theory>
    <InlineData("Beenden_Ja", True)>
    <InlineData("Beenden_Nein", False)>
    <InlineData("Schliessen_Ja", True)>
    Public Sub Beenden_fragt_nach_dem_Speichern(Name As String, Gespeichert As Boolean)
        EEP("start")
        ' Test.ini is deleted first, so its presence afterwards shows whether the job saved.
        Dim Datei = Path.Combine(EEP_Home, "TELLAVEL", "Test.ini")
        If File.Exists(Datei) Then File.Delete(Datei)
        Dim Ergebnis = Kind(Name)
        Assert.True(Ergebnis.Item1 = 0, Ergebnis.Item2)
        ' The output must show that the Frage dialog was answered.
        Assert.Contains("DIALOG Frage", Ergebnis.Item2)
        Assert.Equal(Gespeichert, File.Exists(Datei))
        If Gespeichert Then Assert.Contains("[2,2]", File.ReadAllText(Datei))
    End Sub

    <Fact>
    Public Sub Start_ohne_EEP_Installation_endet_mit_Meldung()
        ' An empty folder as registry and HOME gives the child no install entries.
        Dim Leer = Path.Combine(EEP_Home, "leer")
        Directory.CreateDirectory(Leer)
        Dim Ergebnis = Kind("Start_Fehler", Leer)
        Assert.Contains("DIALOG Hinweis", Ergebnis.Item2)
        ' The job must show the notice and stop before GESTARTET is printed, yet still exit with
        ' 0.
        Assert.DoesNotContain("GESTARTET", Ergebnis.Item2)
        Assert.True(Ergebnis.Item1 = 0, Ergebnis.Item2)
        Assert.DoesNotContain("Unhandled Exception", Ergebnis.Item2)
    End Sub

    <Fact>
    Public Sub Start_ohne_laufendes_EEP_endet_mit_Meldung()
        EEP("start")
        ' Start then stop leaves nothing running.
        EEP("stop")
        Dim Ergebnis = Kind("Start_Fehler")
        ' With the registry in place but nothing running the dialog is Fehler, not Hinweis.
        Assert.Contains("DIALOG Fehler", Ergebnis.Item2)
        Assert.DoesNotContain("GESTARTET", Ergebnis.Item2)
        Assert.True(Ergebnis.Item1 = 0, Ergebnis.Item2)
        Assert.DoesNotContain("Unhandled Exception", Ergebnis.Item2)
    End Sub

End Class
