Imports System.Data.SQLite
Imports System.Diagnostics
Imports MyFunc

''' <summary>
''' Each test builds its files under Ordner and calls one EepInstallLocator member; xUnit makes a
''' new instance per test, so each test gets its own Ordner and L.
''' </summary>
Public Class MyFuncTests

    Private ReadOnly L As New EepInstallLocator
    ''' <summary>
    ''' Only the name is fixed here; Modelle and the Anlage test create the folder themselves.
    ''' </summary>
    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))

    Private Function Datei(Name As String, ParamArray Zeilen() As String) As String
        Return TracksElementTests.Modell(Ordner, Name, Zeilen)
    End Function

    Private Function Katalog() As String
        ' Sections 00, 01, 02 and 04: 00 holds the icon, 01 the filter section, types and one scan
        ' path, and 03 is left out so readers stop at the gap.
        Return Datei("Gleise.inf", "[Gleise_1_00]", "Name_GER=""Gleise""", "Name_ENG=""Tracks""", "Icon=3",
                     "[Gleise_1_01]", "Name_GER=""Weichen""", "Name_ENG=""Switches""", "FilterSection=""Gleise_1_01""", "Types=1,2", "ScanPath1=""\Gleise\A""",
                     "[Gleise_1_02]", "Name_GER=""Signale""", "Name_ENG=""Signals""",
                     "[Gleise_1_04]", "Name_GER=""Nach der Luecke""")
    End Function

    <Fact>
    Public Sub INF_Eintrag_schreiben_lesen_und_loeschen()
        Dim INF = Datei("x.inf", "[Gleise00]", "Name_GER=""Kopf""", "[Gleise01]", "Name_GER=""Erste""")

        ' The first section without Name_GER is filled; values are stored quoted and read without.
        Assert.Equal("Gleise02", L.INF_Eintrag_Schreiben(INF, "x.inf", "Neu", "5"))
        Assert.Equal("Neu", L.INI_Eintrag_Lesen(INF, "gleise02", "NAME_GER"))
        ' Index 2 with prefix Gleise is section Gleise02; its Types holds the single value passed
        ' to the write.
        Assert.Equal({"5"}, L.INF_Lesen_Einzelnen_Wert(INF, 2, "Gleise", "Types", False))
        ' The name is written under the French key as well, in quotes.
        Assert.Contains("Name_FRA=""Neu""", File.ReadAllText(INF))

        ' Deleting one key leaves the rest of the section, so Name_GER still reads back.
        L.EintragLoeschen("Gleise02", "Types", INF)
        Assert.Equal("", L.INI_Eintrag_Lesen(INF, "Gleise02", "Types"))
        Assert.Equal("Neu", L.INI_Eintrag_Lesen(INF, "Gleise02", "Name_GER"))

        ' With the section gone its number is free again, and the next write takes Gleise01.
        L.AbschnittLoeschen("Gleise01", INF)
        Assert.DoesNotContain("Erste", File.ReadAllText(INF))
        Assert.Equal("Gleise01", L.INF_Eintrag_Schreiben(INF, "x.inf", "Wieder", ""))
    End Sub

    <Fact>
    Public Sub INF_Katalog_lesen()
        Dim INF = Katalog()
        ' EMPTYLINE.INF and sources.inf are listed but left out of the result; the index itself
        ' comes last with its full path.
        Dim Index = Datei("index.ini", "[TreeOrder]", "File00=""Gleise.inf""", "File01=""EMPTYLINE.INF""", "File02=""sources.inf""", "File03=""Signale.inf""")
        Assert.Equal({"Gleise.inf", "Signale.inf", Ordner & "\index.ini"}, L.INI_Einlesen(Ordner, 0, 11))

        ' Names stop at the first missing section and end with the key prefix.
        Assert.Equal({"Gleise", "Weichen", "Signale", "Gleise_1_"}, L.INF_Lesen(INF, "DE"))
        ' EN switches to the Name_ENG values; the prefix still ends the list.
        Assert.Equal({"Tracks", "Switches", "Signals", "Gleise_1_"}, L.INF_Lesen(INF, "EN"))
        ' The full read with de-DE puts the head section's key and two more values ahead of the
        ' same German list.
        Assert.Equal({"Gleise_1_00", "Gleise", "1", "Gleise", "Weichen", "Signale", "Gleise_1_"}, L.INF_Lesen_Komplett(INF, "de-DE"))
        ' The header joins the head name and the key prefix with -#-.
        Assert.Equal("Gleise-#-Gleise_1_", L.HeaderLesen(INF))
        ' With the last flag True, index 0 gives the head section as key, prefix and number
        ' instead of a key's values.
        Assert.Equal({"Gleise_1_00", "Gleise_1_", "00"}, L.INF_Lesen_Einzelnen_Wert(INF, 0, "", "", True))
        Assert.Equal({"1", "2"}, L.INF_Lesen_Einzelnen_Wert(INF, 1, "Gleise_1_", "Types", False))
        ' Only section 00 has an Icon key, so the 3 comes from the head.
        Assert.Equal("3", L.INF_Icon_Lesen(INF, ""))

        Dim Pfade = L.ScanPath(INF, "Gleise_1_01")
        ' The section's list has 23 entries; the first five are its German name, filter section,
        ' types as one string, the first scan path and an empty second.
        Assert.Equal(23, Pfade.Count)
        Assert.Equal({"Weichen", "Gleise_1_01", "1,2", "\Gleise\A", ""}, Pfade.Take(5))

        Dim Kon = Datei("Gleise.kon", "[Kon001]", "Name=""Eins""", "[Kon002]", "Name=""Zwei""", "[Kon004]", "Name=""Vier""")
        ' Kon sections count in three digits from 001; Kon003 is absent, so Vier is never read.
        Assert.Equal({"Eins", "Zwei"}, L.KonLesen(Kon))

        Dim Neu = Datei("Modelle.ini", "[Category_12]", "File0001=a.3dm", "File0002=b.3dm", "[Category_3]", "File0001=c.3dm", "File0003=x.3dm")
        ' Each Category_ section gives its number and then its files up to the first gap, so x.3dm
        ' after the absent File0002 is dropped.
        Assert.Equal({"12", "a.3dm", "b.3dm", "3", "c.3dm"}, L.INI_Neue_Modelle_Lesen(Neu))
    End Sub

    <Fact>
    Public Sub INF_Lesen_Randfaelle()
        ' The creator files number with three digits and name entries with a plain Name key.
        Dim Ersteller = Datei("creator_model.inf", "[Ersteller000]", "Name_GER=""Ersteller""", "[Ersteller001]", "Name=""Anna""", "[Ersteller002]", "Name=""Bert""")
        ' The list again ends with the key prefix, here without an underscore.
        Assert.Equal({"Ersteller", "Anna", "Bert", "Ersteller"}, L.INF_Lesen(Ersteller, "DE"))

        ' A missing file gives only the CD marker its path ends in, or nothing.
        Assert.Equal({"CDIn"}, L.INF_Lesen(Path.Combine(Ordner, "CDIn"), "DE"))
        ' Paths without a file give empty results rather than exceptions.
        Assert.Empty(L.INF_Lesen_Komplett(Path.Combine(Ordner, "fehlt.inf"), "de-DE"))
        Assert.Equal("CDOut", L.INF_Icon_Lesen(Path.Combine(Ordner, "CDOut"), ""))
        Assert.Empty(L.INF_Lesen_Einzelnen_Wert(Path.Combine(Ordner, "fehlt.inf"), 1, "A_", "Types", False))
        Assert.Empty(L.INI_Einlesen(Path.Combine(Ordner, "fehlt"), 0, 11))
    End Sub

    <Fact>
    Public Sub INF_Katalog_schreiben()
        Dim INF = Katalog()
        Dim Index = Datei("index.ini", "[TreeOrder]", "File00=""Gleise.inf""", "File02=""Signale.inf""")
        ' A new file goes after the highest entry, not into a gap.
        L.INI_Schreiben("index.ini", "Neu.inf", Index)
        Assert.Equal("Neu.inf", L.INI_Eintrag_Lesen(Index, "TreeOrder", "File03"))

        ' Position 1 is the head and returns an empty string; position 2, passed with its old name
        ' Weichen, is Gleise_1_01, which the call returns.
        Assert.Equal("", L.INF_Eintrag_Aendern(INF, "Gleise.inf", "Gleisbau", 1, "", "de-DE"))
        Assert.Equal("Gleise_1_01", L.INF_Eintrag_Aendern(INF, "Gleise.inf", "Weichenbau", 2, "Weichen", "de-DE"))
        Assert.Equal({"Gleisbau", "Weichenbau", "Signale", "Gleise_1_"}, L.INF_Lesen(INF, "DE"))

        ' A new entry fills the gap; empty scan paths are left out.
        Assert.Equal("Gleise_1_03", L.EintragSchreibenNeu(INF, "Gleise.inf", "Neu", "\P1", "", "\P3", "", "", ""))
        Assert.Equal({"\P1", "\P3"}, L.INF_Lesen_Einzelnen_Wert(INF, 3, "Gleise_1_", "ScanPath", False))
        ' The new entry gets the single type 24.
        Assert.Equal({"24"}, L.INF_Lesen_Einzelnen_Wert(INF, 3, "Gleise_1_", "Types", False))

        ' The section is found by its FilterSection; paths after the last new one stay.
        L.INF_ScanPath_Aktualisieren(INF, New List(Of String) From {"\Q1", "\Q2", "LEER"}, "Gleise_1_03")
        ' Worked: old ScanPath1 \P1 and ScanPath3 \P3; new \Q1 and \Q2 fill slots 1 and 2, and
        ' LEER in slot 3 keeps \P3.
        Assert.Equal({"\Q1", "\Q2", "\P3"}, L.INF_Lesen_Einzelnen_Wert(INF, 3, "Gleise_1_", "ScanPath", False))

        Dim Kopf = Path.Combine(Ordner, "Neu.inf")
        ' The new file's header gets prefix Neu_ from the file name and icon 3.
        L.HeaderSchreiben("Neu.inf", Kopf, "Haupt")
        Assert.Equal({"Haupt", "Neu_"}, L.INF_Lesen(Kopf, "DE"))
        Assert.Equal("3", L.INF_Icon_Lesen(Kopf, ""))
    End Sub

    <Fact>
    Public Sub Modell_INI_lesen_und_schreiben()
        Dim Res = Path.Combine(Ordner, "Resourcen")
        Datei("Resourcen/Signale/Signale/Signal_unsichtbar.3dm")
        Datei("Resourcen.unp/Signale/Signale/Signal_unsichtbar.3dm")
        ' The unpacked copy wins over the plain one.
        Assert.Equal(Res & ".unp\Signale\Signale\Signal_unsichtbar.3dm", L.DummyErmitteln(Res))
        ' With neither copy under Ordner the result is Nothing.
        Assert.Null(L.DummyErmitteln(Ordner))
        ' Unpacked resources are recognised by one particular model under
        ' Rollmaterial\Schiene\Lokomotiven, not by the .unp folder.
        Assert.False(L.ResourcenEntpakt(Res))
        Datei("Resourcen/Rollmaterial/Schiene/Lokomotiven/DAMPFLOK89.3dm")
        Assert.True(L.ResourcenEntpakt(Res))

        Dim Modell = Datei("Resourcen/Rollmaterial/Lok.3dm")
        Dim INI = Datei("Resourcen/Rollmaterial/Lok.ini", "[FileInfo]", "Name_GER=""Lok""", "Description_GER=""Dampflok""", "Country=DE", "Icon=5",
                        "MovAxis1_GER=""Tür""", "MovAxis3_GER=""Dach""")
        ' Ten fields: name, description, an empty one, country, five empty ones and the icon.
        Assert.Equal({"Lok", "Dampflok", "", "DE", "", "", "", "", "", "5"}, L.INI_Modell_Lesen(Modell))
        ' The description read joins six fields with -##- and appends the upper-cased INI path.
        Assert.Equal("Lok-##-Dampflok-##--##--##--##--##-" & UCase(INI), L.IniModellLesen_Beschreibung(Modell))
        ' The write answers Ok and changes field 1 of what INI_Modell_Lesen returns.
        Assert.Equal("Ok", L.IniModellSchreiben_Beschreibung(Modell, "Tenderlok"))
        Assert.Equal("Tenderlok", L.INI_Modell_Lesen(Modell)(1))

        ' Axis names are read across gaps.
        Assert.Equal({"1-#-Tür", "3-#-Dach"}, L.INI_Modell_Achse_Lesen(Modell))
        ' Axis names are written to the INI path itself, not the model path.
        L.INI_Modell_Achse_Schreiben(INI, "MovAxis2_GER", "Mitte")
        Assert.Equal({"1-#-Tür", "2-#-Mitte", "3-#-Dach"}, L.INI_Modell_Achse_Lesen(Modell))

        ' A model missing under RESOURCEN is read from RESOURCEN.UNP.
        Datei("Resourcen.unp/Immobilien/Haus.ini", "[FileInfo]", "Name_GER=""Haus""")
        ' The model path is passed with backslashes only.
        Assert.Equal("Haus", L.INI_Modell_Lesen((Res & "/Immobilien/Haus.3dm").Replace("/", "\"))(0))
    End Sub

    ''' <summary>
    ''' A copy of the stand-in's Models.db in Ordner, with rows added through parameters.
    ''' </summary>
    Private Function Modelle(ParamArray Zeilen()() As String) As SQLiteConnection
        ' Four levels up from the output folder lies the project's stubs tree.
        Dim EEP = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "EEP", "EEP11")
        Directory.CreateDirectory(Ordner)
        ' File.Copy does not overwrite, so Modelle works once per test instance.
        File.Copy(Path.Combine(EEP, "Resourcen", "categories", "Models.db"), Path.Combine(Ordner, "Models.db"))
        Dim DB As New SQLiteConnection("Data Source=" & Path.Combine(Ordner, "Models.db"))
        DB.Open()
        For Each Zeile In Zeilen
            ' The table name is spliced into the SQL, as parameters cannot name tables; name and
            ' path go in as parameters and sSection starts empty.
            Using Befehl As New SQLiteCommand("INSERT INTO " & Zeile(0) & " (sName, sPath, sSection) VALUES (@Name, @Pfad, '')", DB)
                Befehl.Parameters.AddWithValue("@Name", Zeile(1))
                Befehl.Parameters.AddWithValue("@Pfad", Zeile(2))
                Befehl.ExecuteNonQuery()
            End Using
        Next
        ' The connection stays open; the caller closes it with Using.
        Return DB
    End Function

    Private Function Abfrage(DB As SQLiteConnection, SQL As String, Pfad As String) As String
        Using Befehl As New SQLiteCommand(SQL, DB)
            Befehl.Parameters.AddWithValue("@Pfad", Pfad)
            ' Convert.ToString makes both no row and a NULL value an empty string.
            Return Convert.ToString(Befehl.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub Umlaute_im_Modellkatalog_umbenennen()
        ' U+FFFD stands in the stored path where the file on disk has ü.
        Dim Kaputt = ChrW(&HFFFD)
        Using DB = Modelle({"DB_KAT", "Signal 1°", "\Signale\S1.3dm"}, {"DB_KAT", "Lok_HD(GK3)", "\Rollmaterial\L" & Kaputt & "k.3dm"}, {"DB_KAT", "Haus", "\Immobilien\Haus.3dm"})
            Datei("Res/Signale/S1.3dm")
            Datei("Res/Signale/S1.ini", "[FileInfo]", "Name_GER=""Signal Eins""")
            Datei("Res/Rollmaterial/Lük.3dm")
            Datei("Res/Rollmaterial/LÜK.INI", "[FileInfo]", "Name_GER=""Lük HD""")
            ' Ordner holds the copied Models.db and Res the model files.
            L.UmlauteUmbenennen(Ordner, Path.Combine(Ordner, "Res"))

            ' The name comes from Name_GER of the model's INI.
            Assert.Equal("Signal Eins", Abfrage(DB, "SELECT sName FROM DB_KAT WHERE sPath = @Pfad", "\Signale\S1.3dm"))
            ' HD(GK3) rows get the repaired path, and sbPfad the INI of the stored one.
            Assert.Equal(UCase("\Rollmaterial\L" & Kaputt & "k.INI"), Abfrage(DB, "SELECT sbPfad FROM DB_KAT WHERE sPath = @Pfad", "\Rollmaterial\Lük.3dm"))
            Assert.Equal("Lük HD", Abfrage(DB, "SELECT sName FROM DB_KAT WHERE sPath = @Pfad", "\Rollmaterial\Lük.3dm"))
            ' Haus has no files under Res, so its row keeps its name.
            Assert.Equal("Haus", Abfrage(DB, "SELECT sName FROM DB_KAT WHERE sPath = @Pfad", "\Immobilien\Haus.3dm"))
        End Using
    End Sub

    <Fact>
    Public Sub INF_Eintrag_loeschen_nummeriert_nach()
        Dim INF = Path.Combine(Ordner, "Kat.inf")
        Dim Saetze As New List(Of EepInstallLocator.Datensatz)
        For Each Nr In {1, 2, 3, 4}
            ' Four entries Kat_01 to Kat_04 under head Kat_00, each with its own scan path and
            ' types 1,2.
            Saetze.Add(New EepInstallLocator.Datensatz With {.A_INF_Path = INF, .H_Kompletter_Name = "Kat_00", .H_Name_GER = "Kat", .H_IconID = 3,
                       .D_Name = "Kat_", .D_ID = Nr, .D_Kompletter_Name = "Kat_0" & Nr, .D_Name_GER = {"Eins", "Zwei", "Drei", "Vier"}(Nr - 1),
                       .D_FilterSection = "Kat_0" & Nr, .D_ScanPath = {"\P" & Nr}, .D_Types = {"1", "2"}, .D_Icons = New String() {}})
        Next
        Using DB = Modelle({"DB_KAT", "Drei", "Kat_03"}, {"Models", "Drei", "Kat_03"}, {"DB_KAT", "Vier", "Kat_04"}, {"Models", "Vier", "Kat_04"})
            ' Zwei is the entry to delete; the entries after it move down one number.
            L.INI_Neu_Schreiben(INF, "L", Ordner, "Zwei", Saetze)

            Assert.Equal({"Kat", "Eins", "Drei", "Vier", "Kat_"}, L.INF_Lesen(INF, "DE"))
            ' Kat_02 now holds the former Kat_03's types and scan path, and its FilterSection is
            ' renumbered with it.
            Assert.Equal({"Kat_02", "1,2", "\P3"}, {L.INI_Eintrag_Lesen(INF, "Kat_02", "FilterSection"), L.INI_Eintrag_Lesen(INF, "Kat_02", "Types"), L.INI_Eintrag_Lesen(INF, "Kat_02", "ScanPath1")})
            ' Both tables follow: rows with sPath Kat_03 get sSection Kat_02, those with Kat_04
            ' get Kat_03.
            Assert.Equal("Kat_02", Abfrage(DB, "SELECT sSection FROM DB_KAT WHERE sPath = @Pfad", "Kat_03"))
            Assert.Equal("Kat_02", Abfrage(DB, "SELECT sSection FROM Models WHERE sPath = @Pfad", "Kat_03"))
            Assert.Equal("Kat_03", Abfrage(DB, "SELECT sSection FROM DB_KAT WHERE sPath = @Pfad", "Kat_04"))
            Assert.Equal("Kat_03", Abfrage(DB, "SELECT sSection FROM Models WHERE sPath = @Pfad", "Kat_04"))
        End Using
    End Sub

    <Fact>
    Public Sub Anlage_Einlesen_nach_Segmenten()
        Dim Anlage = Path.Combine(Ordner, "Test.anl3")
        Directory.CreateDirectory(Ordner)
        TracksAnlage.Voll().Save(Anlage)
        ' Segment 0 of kind Gleis gives the track style and the signal; segment 9 gives nothing.
        Assert.Equal({"\Gleisstile\Gleise\Standard.gsb", "\Signale\Hauptsignal.3dm"}, L.Anlage_Einlesen(Anlage, "Gleis", 0))
        Assert.Empty(L.Anlage_Einlesen(Anlage, "Gleis", 9))
        Assert.Equal({"\Immobilien\Haus.3dm", "\Gleisobjekte\DKW.3dm"}, L.Anlage_Einlesen(Anlage, "Immobilie", 0))
        ' The kind Güter maps to the Gueter folder.
        Assert.Equal({"\Gueter\Kiste.3dm"}, L.Anlage_Einlesen(Anlage, "Güter", 0))
        ' Single also checks that exactly one vehicle is listed; only the start and end of its
        ' path are fixed.
        Dim Fahrzeug = L.Anlage_Einlesen(Anlage, "Rollmaterial", 0).Single()
        Assert.StartsWith("\Rollmaterial\", Fahrzeug)
        Assert.EndsWith("Lok.3dm", Fahrzeug)
    End Sub

    <Fact>
    Public Sub FromBase64_dekodiert_und_weist_Falsches_ab()
        Assert.Equal("EEP", L.FromBase64("RUVQ"))
        ' Malformed input is not caught: the FormatException reaches the caller.
        Assert.Throws(Of FormatException)(Function() L.FromBase64("kein base64!"))
    End Sub

    <Fact>
    Public Sub GetAsci_zaehlt_die_Zeichencodes_zusammen()
        ' Worked: the result is the decimal sum of the character codes; A alone is 65, and the
        ' eight letters of the second string add up to 769.
        Assert.Equal("65", L.GetAsci("A"))
        Assert.Equal("769", L.GetAsci("MelbeTec"))
    End Sub

    ''' <summary>
    ''' DateiVerschieben upper-cases the whole path, so the call goes relative from Ordner.
    ''' </summary>
    <Fact>
    Public Sub Gepacktes_Modell_verschieben()
        Datei("RES.UNP/LOK.3DM", "Modell")
        Datei("RES.UNP/LOK.INI", "[FileInfo]")
        Directory.CreateDirectory(Path.Combine(Ordner, "RES"))
        Dim Vorher = Environment.CurrentDirectory
        ' The current directory is process-wide, so it is restored in Finally even when the assert
        ' fails.
        Environment.CurrentDirectory = Ordner
        Try
            Assert.True(L.DateiVerschieben("RES.UNP/LOK.3DM"))
        Finally
            Environment.CurrentDirectory = Vorher
        End Try
        Assert.Equal("Modell", File.ReadAllText(Path.Combine(Ordner, "RES", "LOK.3DM")).Trim())
        ' The INI moves with the model, and the source model is gone afterwards.
        Assert.True(File.Exists(Path.Combine(Ordner, "RES", "LOK.INI")))
        Assert.False(File.Exists(Path.Combine(Ordner, "RES.UNP", "LOK.3DM")))
    End Sub

    <Fact>
    Public Sub Modell_aus_dem_Betrachter()
        Dim Modell = TracksElementTests.Modell(Ordner, "Lok.3dm", "ModelInfo=7", "Cabin=1", "LOD=0,120,40,30,20,10", "Achse=Tuer,0,100", "Achse=Dach,0,50")
        Dim Daten As Daten_Modell = L.Modell_Auswerten(New Modellansicht.Modellansicht, Modell, 0)
        ' Without a track ID the model info is halved (7 / 2 rounds to 4).
        Assert.Equal(4, Daten.TrackID)
        Assert.True(Daten.isCabin)
        Assert.Equal({3, 40, 30, 20, 10, 20}, {Daten.Lod(0).AnzahlLod, Daten.Lod(0).Lod0, Daten.Lod(0).Lod1, Daten.Lod(0).Lod2, Daten.Lod(0).Lod3, Daten.Lod(0).Lod4})
        Assert.Equal({"Tuer", "Dach"}, Daten.Achsen.Select(Function(a) a.AchsenName))
        ' A zero level after the second one is no level.
        Dim Zwei = L.Modell_Auswerten(New Modellansicht.Modellansicht, TracksElementTests.Modell(Ordner, "Wagen.3dm", "LOD=0,100,60,40,0,0"), 0).Lod(0)
        Assert.Equal({1, 60, 40, 0}, {Zwei.AnzahlLod, Zwei.Lod0, Zwei.Lod1, Zwei.Lod2})

        ' As strings: the six level fields, the cabin flag and the halved track ID.
        Assert.Equal({"3", "40", "30", "20", "10", "20", "True", "4"}, L.Achsen_Lesen(New Modellansicht.Modellansicht, Modell, "Lod GleisID Kabine", False))
        Dim System = TracksElementTests.Modell(Ordner, "Gleisobjekte/System/Prellbock.3dm", "TrackId=2")
        ' Models under Gleisobjekte\System give no values.
        Assert.Empty(L.Achsen_Lesen(New Modellansicht.Modellansicht, System.Replace("/", "\"), "Lod", False))
    End Sub

End Class

''' <summary>
''' EEP_Check and IstEEPgestartet look for EEP among the running processes; a copy of sleep under
''' EEP's process name stands in for it.
''' </summary>
<Collection("EEP")>
Public Class MyFuncProzessTests

    ''' <summary>
    ''' Copies /bin/sleep under the given name so the process list shows that name, and waits 300 ms
    ''' for it to appear.
    ''' </summary>
    Private Function Starten(Name As String) As Process
        Dim Programm = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"), Name)
        Directory.CreateDirectory(Path.GetDirectoryName(Programm))
        File.Copy("/bin/sleep", Programm)
        ' chmod makes the copy executable before it is started.
        Process.Start("chmod", "+x """ & Programm & """").WaitForExit()
        Dim P = Process.Start(Programm, "30")
        Threading.Thread.Sleep(300)
        Return P
    End Function

    <Fact>
    Public Sub EEP_laeuft_nach_Prozessname()
        ' eep11.sh stop runs first, so no earlier process counts.
        Oberflaeche.EEP("stop")
        Dim L As New EepInstallLocator
        ' Processes that end while the list is read are skipped, here and in EEP_Check.
        Dim U = Oberflaeche.Unruhe()
        ' Twenty checks while Unruhe keeps the process list changing.
        For i = 1 To 20
            Assert.False(L.IstEEPgestartet(11))
        Next
        Dim P = Starten("EEP11x64")
        Try
            Assert.True(L.IstEEPgestartet(11))
            ' A name with 11 does not count for version 10.
            Assert.False(L.IstEEPgestartet(10))
            ' On a 64-bit system only x64 builds count.
            Assert.Equal(Environment.Is64BitOperatingSystem, L.EEP_Check(11))
        Finally
            P.Kill()
            P.WaitForExit()
        End Try
        Dim Q = Starten("EEP10")
        Try
            Assert.True(L.IstEEPgestartet(100))
            Assert.Equal(Not Environment.Is64BitOperatingSystem, L.EEP_Check(10))
        Finally
            Q.Kill()
            Q.WaitForExit()
        End Try
        U.Kill()
    End Sub

End Class
