''' <summary>
''' Uses each library once the way MelbeTec does, on the files of the EEP stand-in. Run it in
''' $EEP_HOME with the stand-in started (see README).
''' </summary>
Module Beispiel

    Sub Main()
        ' Builder: the program's language file; text 145 is the EEP version it looks for.
        Dim Texte = New Builder.Funktionen().Language_Datei_Lesen(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MelbeTec.lng"))
        Dim Version = CInt(Texte(145))
        Console.WriteLine("Builder: {0} Texte, gesucht wird EEP {1}", Texte.Count, Version)

        ' MyFunc: the install from the registry, then the entries of the first INF catalogue.
        Dim MF As New MyFunc.EepInstallLocator
        Dim Start = MF.StartNeu(Version)
        Console.WriteLine("MyFunc: EEP in {0}, Ressourcen in {1}, zuletzt {2}", Start.Directory, Start.ResBase, Start.LastAnl)
        Dim Katalog = Start.ResBase & "\categories\Static_Structures"
        Dim Dateien = MF.INI_Einlesen(Katalog, 0, Version)
        Console.WriteLine("MyFunc: Katalog {0}: {1}", Dateien(0), String.Join(", ", MF.INF_Lesen(Katalog & "\" & Dateien(0), "DE")))

        ' Tracks: the rails of the layout with their neighbours, signals and cameras.
        Dim T As New Tracks.Tracks
        Dim Anlage = XElement.Load(Start.LastAnl)
        Dim Verbindungen As New List(Of Tracks.Daten_Verbindung)
        For i = 0 To T.GL_Verbindung_Zaehlen(Anlage, 0) - 1
            Verbindungen.Add(T.GL_Verbindung_Lesen(Anlage, 0, i))
        Next
        For i = 0 To T.GL_Zaehlen(Anlage, 0) - 1
            Dim G As Tracks.Daten_Gleis = T.GL_Lesen(0, i, Anlage, 0, 0, 0, New List(Of Tracks.Daten_Alle_Modelle), Verbindungen, False)
            Console.WriteLine("Tracks: Gleis {0}: Anfang {1}, Fahrt {2}, Abzweig {3}", G.GleisID, G.Anfang, G.Fahrt, G.Abzweig)
            For n = 0 To T.SG_Zaehlen(Anlage, 0, i) - 1
                Dim S As Tracks.Daten_Signal = T.SG_Lesen(Anlage, 0, i, n, 0, 0, 0)
                Console.WriteLine("Tracks:   Signal {0} in Stellung {1}", S.Key_ID, S.stellung)
            Next
        Next
        For k = 0 To T._Kamera_Zaehlen(Anlage) - 1
            Console.WriteLine("Tracks: Kamera {0}", CType(T._Kamera_Lesen(Anlage, k, 0, 0, 0), Tracks.Daten_Kamera).name)
        Next

        ' One element written back: the first signal switched, saved beside the layout.
        Dim Erstes As Tracks.Daten_Signal = T.SG_Lesen(Anlage, 0, 0, 0, 0, 0, 0)
        Erstes.stellung = If(Erstes.stellung = 1, 2, 1)
        T.SG_Schreiben(Anlage, Erstes, 1)
        Dim Kopie = Path.ChangeExtension(Start.LastAnl, ".Beispiel.anl3")
        Anlage.Save(Kopie)
        Dim Gelesen As Tracks.Daten_Signal = T.SG_Lesen(XElement.Load(Kopie), 0, 0, 0, 0, 0, 0)
        Console.WriteLine("Tracks: Signal {0} in {1} jetzt in Stellung {2}", Gelesen.Key_ID, Kopie, Gelesen.stellung)
    End Sub

End Module
