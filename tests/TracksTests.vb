Imports Tracks

Public Class TracksTests

    ' Four straight pieces of 10 m along X in track system 0; piece 2 is a switch whose branch
    ' leads to piece 4.
    Friend Shared Function Anlage() As XElement
        Dim Gleissystem = <Gleissystem TrackSystemNumber="1" type="Eisenbahn"/>
        For Each Nr In {1, 2, 3, 4}
            Dim X = If(Nr = 4, 2000, (Nr - 1) * 1000)
            Gleissystem.Add(<Gleis GleisID=<%= Nr %> clsid="x" Key_Id=<%= Nr %>>
                                <Dreibein>
                                    <Vektor x=<%= X %> y=<%= If(Nr = 4, 300, 500) %> z="0"/>
                                    <Vektor x="1" y="0" z="0"/>
                                    <Vektor x="0" y="1" z="0"/>
                                    <Vektor x="0" y="0" z="1"/>
                                </Dreibein>
                                <Charakteristik Kruemmung="0" Torsion="0" Fuehrungsverdrehung="0" Kurve="0" Laenge="1000.0"/>
                            </Gleis>)
        Next
        Gleissystem.Add(<Gleisverbindung GleisID1="1" Anschluss1="Ende" GleisID2="2" Anschluss2="Anfang"/>,
                        <Gleisverbindung GleisID1="2" Anschluss1="Ende" GleisID2="3" Anschluss2="Anfang"/>,
                        <Gleisverbindung GleisID1="2" Anschluss1="EndeAbzweig" GleisID2="4" Anschluss2="Anfang"/>)
        Return <sutrackp><%= Gleissystem %></sutrackp>
    End Function

    <Fact>
    Public Sub Gleise_mit_Nachbarn_lesen()
        Dim T As New Tracks.Tracks
        Dim XE = Anlage()
        Dim GLV As New List(Of Daten_Verbindung)
        For i = 0 To T.GL_Verbindung_Zaehlen(XE, 0) - 1
            GLV.Add(T.GL_Verbindung_Lesen(XE, 0, i))
        Next
        Assert.Equal(2, GLV(2).GleisAnschluss1)
        Dim Gleise As New List(Of Daten_Gleis)
        For i = 0 To T.GL_Zaehlen(XE, 0) - 1
            Gleise.Add(T.GL_Lesen(0, i, XE, 1, 2, 3, New List(Of Daten_Alle_Modelle), GLV, False))
        Next
        Assert.Equal(4, Gleise.Count)
        Dim Nachbarn = Gleise.Select(Function(g) {g.Anfang, g.Fahrt, g.Abzweig, g.KoAbzweig}).ToList()
        Assert.Equal({0, 2, 0, 0}, Nachbarn(0))
        Assert.Equal({1, 3, 4, 0}, Nachbarn(1))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(2))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(3))
        ' Drawing coordinates: file units / 100, Y negated.
        Assert.Equal({10.0F, -5.0F, 20.0F, -5.0F}, {Gleise(1).SX, Gleise(1).SY, Gleise(1).ZX, Gleise(1).ZY})
        Assert.True(Gleise(1).Gerade)
        Assert.Equal(1, Gleise(1).GleisSystemID)

        ' Stored from the far tracks' side, the switch's Abzweig and KoAbzweig are found as well.
        XE.Element("Gleissystem").Elements("Gleisverbindung").Last().Remove()
        XE.Element("Gleissystem").Add(<Gleisverbindung GleisID1="4" Anschluss1="Anfang" GleisID2="2" Anschluss2="EndeAbzweig"/>,
                                      <Gleisverbindung GleisID1="1" Anschluss1="Anfang" GleisID2="2" Anschluss2="EndeKoAbzweig"/>)
        GLV = Enumerable.Range(0, T.GL_Verbindung_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Verbindung_Lesen(XE, 0, i), Daten_Verbindung)).ToList()
        Dim Weiche As Daten_Gleis = T.GL_Lesen(0, 1, XE, 1, 2, 3, New List(Of Daten_Alle_Modelle), GLV, False)
        Assert.Equal({1, 3, 4, 1}, {Weiche.Anfang, Weiche.Fahrt, Weiche.Abzweig, Weiche.KoAbzweig})
    End Sub

End Class

''' <summary>
''' The Tracks readers and writers on TracksAnlage.Voll, one test per kind of layout element.
''' </summary>
Public Class TracksElementTests

    Private ReadOnly T As New Tracks.Tracks
    Private ReadOnly XE As XElement = TracksAnlage.Voll()

    Private Function Gleise() As List(Of Daten_Gleis)
        Dim GLV = Enumerable.Range(0, T.GL_Verbindung_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Verbindung_Lesen(XE, 0, i), Daten_Verbindung)).ToList()
        Return Enumerable.Range(0, T.GL_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Lesen(0, i, XE, 0, 0, 0, New List(Of Daten_Alle_Modelle), GLV, False), Daten_Gleis)).ToList()
    End Function

    <Fact>
    Public Sub Gleise_schreiben_und_loeschen()
        Dim Zweites As Daten_Gleis = Gleise()(1)
        Zweites.gsbname = "\Gleisstile\Gleise\Neu.gsb"
        Assert.Equal(1, T.GL_Schreiben(XE, Zweites, 1))
        Assert.Equal("\Gleisstile\Gleise\Neu.gsb", Gleise()(1).gsbname)
        Assert.Equal("\Gleisstile\Gleise\Standard.gsb", Gleise()(0).gsbname)
        Assert.Equal(-1, T.GL_Verbindung_Schreiben(XE, New Daten_Verbindung With {.GleisID1 = 2, .Anschluss1 = "Ende", .GleisID2 = 1, .Anschluss2 = "Anfang"}, 0))
        Assert.Equal(2, T.GL_Verbindung_Zaehlen(XE, 0))
        Assert.Equal("0", T.GL_System_Nr_holen(XE, 1, "11"))
        Assert.True(T.GL_Loeschen(XE, 0, 1))
        Assert.Equal(1, T.GL_Zaehlen(XE, 0))
    End Sub

    <Fact>
    Public Sub Signale_und_ihre_Lage()
        Dim S1 As Daten_Signal = T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0)
        Dim S2 As Daten_Signal = T.SG_Lesen(XE, 0, 1, 0, 0, 0, 0)
        Assert.Equal({7, 1, 0, 0}, {S1.Key_ID, S1.GleisSystem, S1.GLIndex, S1.SGIndex})
        Assert.Equal({"5"}, S1.Fn)
        Assert.Equal(200.0F, S1.wirkungsdistanz)
        ' Straight track: beside the track by Hofs/2 along the normal; curved track: along the
        ' chord of the arc, on the other side for the opposite direction.
        T.Signal_Berechnen_V_Signal(New List(Of Daten_Signal) From {S1, S2}, Gleise(), False)
        Assert.Equal({13.0F, -7.0F}, {S1.SX, S1.SY})
        Assert.Equal(20.0052, S2.SX, 3)
        Assert.Equal(-3.003, S2.SY, 3)

        S1.stellung = 2
        Assert.True(T.SG_Schreiben(XE, S1, 1) >= 0)
        Assert.Equal(2, CType(T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0), Daten_Signal).stellung)
        Dim Neu As New Daten_Signal With {.GleisSystem = 1, .GLIndex = 1, .SGIndex = 1, .Position = 20, .ParaOderAnti = 0,
                                           .clsid = "S", .name = "\Signale\Vorsignal.3dm", .Key_ID = 9, .stellung = 1, .wirkungsdistanz = 50}
        Assert.Equal(3, T.SG_Schreiben(XE, Neu, 3))
        Assert.Equal(2, T.SG_Zaehlen(XE, 0, 1))
        Assert.Equal({9, 1}, {CType(T.SG_Lesen(XE, 0, 1, 1, 0, 0, 0), Daten_Signal).Key_ID, CType(T.SG_Lesen(XE, 0, 1, 1, 0, 0, 0), Daten_Signal).stellung})
    End Sub

    <Fact>
    Public Sub Kontakte_lesen_schreiben_und_legen()
        Assert.Equal(1, T.KP_Zaehlen(XE, 0, 0))
        Dim K As Daten_KP = T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4)
        Assert.Equal({"1", "4"}, {K.GleisID, K.KontaktZiel})
        ' Other contact types get markers 200 before and after the contact on the track.
        Assert.Equal({15.005F, 13.005F, 17.005F, -5.0F}, {K.SX, K.SX1, K.SX2, K.SY})
        Assert.Equal(K.SX, T.PositionKPBerechnen(K, Gleise()).SX)
        K.SetValue = "5"
        Assert.Equal(1, T.KP_Schreiben(XE, K, 1))
        Assert.Equal("5", CType(T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4), Daten_KP).SetValue)
        Assert.Equal(1, T.KP_Schreiben(XE, K, 3))
        Assert.Equal(2, T.KP_Zaehlen(XE, 0, 0))
        Assert.Equal(10, T.KontaktNummerSuchen(New List(Of Daten_KP) From {New Daten_KP With {.KontaktNr = 4}, New Daten_KP With {.KontaktNr = 9}}))

        Dim Klaenge = Enumerable.Range(0, T.SND_Zaehlen(XE)).Select(Function(i) CType(T.SND_Lesen(XE, i), Daten_Routen_Sound)).ToList()
        K.Sound = T.Sound_Setzen("Glocke", Klaenge)
        Assert.Equal(2, CInt(K.Sound))
        Assert.Equal(1, T.Sound_Setzen("Pfiff", Klaenge))
        Assert.Equal("GLOCKE", T.Sound_Holen(K, Klaenge))
    End Sub

    <Fact>
    Public Sub Kameras_lesen_schreiben_anlegen_und_loeschen()
        Dim K As Daten_Kamera = T._Kamera_Lesen(XE, 0, 1, 2, 3)
        Assert.Equal({"Bahnhof", "OK"}, {K.name, K.Status})
        Assert.Equal({2.5F, -3.0F}, {K.SX, K.SY})

        Dim K3 As Daten_3DKamera = T._3D_Kamera_Lesen(XE, 0, 0, 0, 0, Gleise())
        Assert.Equal({15.0F, -5.0F}, {K3.SX, K3.SY})
        Dim Liste As New List(Of Daten_3DKamera) From {K3}
        K3.name = "Rundblick"
        T._3D_Kamera_Schreiben(XE, Liste, 0)
        Assert.Equal("Rundblick", CType(T._3D_Kamera_Lesen(XE, 0, 0, 0, 0, Gleise()), Daten_3DKamera).name)
        T._3D_Kamera_Neu(XE, Liste, 0)
        Assert.Equal(2, T._3D_Kamera_Zaehlen(XE))
        Assert.Equal(1, CType(T._3D_Kamera_Lesen(XE, 1, 0, 0, 0, Gleise()), Daten_3DKamera).Gleisort_gleisID)
        Assert.True(T._3D_Kamera_Loeschen(XE, 1))
        Assert.Equal(1, T._3D_Kamera_Zaehlen(XE))
    End Sub

    <Fact>
    Public Sub Gebaeude_und_Kollektoren()
        Dim Log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Fehler.log")
        If File.Exists(Log) Then File.Delete(Log)
        Assert.Equal(2, T.GO_Zaehlen(XE, 0))
        Dim Haus As Daten_GO_Immobilie = T.GO_Einlesen(XE, 0, 0, 0, 0, 0, "", False)
        Dim DKW As Daten_GO_Immobilie = T.GO_Einlesen(XE, 0, 1, 0, 0, 0, "", False)
        ' A building without collector is written to the error log; one with a collector is Moko.
        Assert.Contains("\Immobilien\Haus.3dm", File.ReadAllText(Log))
        Assert.Equal({ImmoTyp.Immobilie, ImmoTyp.Moko}, {Haus.Typ, DKW.Typ})
        Assert.Equal({25.0F, -10.0F}, {Haus.SX, Haus.SY})

        Dim Kollektor As Daten_Kollektor = T.Kollektor_Lesen(XE, 0)
        Assert.Equal({1, 2}, Kollektor.Gleis.Select(Function(k) k.gleisID))
        Dim G = Gleise()
        T.ImmoIDXuGleiszuordnen(G, New List(Of Daten_GO_Immobilie) From {Haus, DKW}, New List(Of Daten_Kollektor) From {Kollektor})
        Assert.Equal({5, 9, 5, 9}, {G(0).ImmoIDX, G(0).KollektorID, G(1).ImmoIDX, G(1).KollektorID})
        Dim Analyse = T.DKW_Analyse(G(0), G, New List(Of Daten_GO_Immobilie) From {Haus, DKW}, New List(Of Daten_Kollektor) From {Kollektor})
        Assert.Equal({1, 2}, {Analyse.DKWType, Analyse.WeichenstellungDKW})
        Assert.Equal({1, 2}, Analyse.ListeDKWGleise)

        Assert.Equal("0", T.IM_Nr_holen(XE, 1))
        Dim Immo As Immo = CType(T.Immo_Einlesen(XE, 0, 0), Daten_Immobilien).Immobilien.Single()
        Assert.Equal({"\Immobilien\Haus.3dm", "4"}, {Immo.gsbname, Immo.ImmoIdx})
        Assert.Equal(2500.0, Immo.PosX)
        Assert.Equal(2, T.GO_Schreiben(XE, Haus, 2))
        Assert.Equal(1, T._IM_Zaehlen(XE, 0))
        Assert.True(T.IM_Loeschen(XE, 0, "0"))
        Assert.Equal(2, T.KL_Schreiben(XE, Kollektor, 2))
        Assert.Empty(XE.Elements("Kollektor"))
    End Sub

    <Fact>
    Public Sub Gueter_lesen()
        Assert.Equal(1, T._Gueter_Zaehlen(XE))
        Dim Gut As Daten_Gueter = T._Gueter_Lesen(XE, 0, 1, 2, 3)
        Assert.Equal("\Gueter\Kiste.3dm", Gut.gsbname)
        Assert.Equal({2.5F, -2.5F}, {Gut.SX, Gut.SY})
    End Sub

    <Fact>
    Public Sub Einstellungen_Wetter_Landschaft_LUA_und_Animation()
        Assert.Equal({"1", "4", "7"}, {CType(T.Settings_Lesen(XE), Daten_Settings).TrainElect & "", CType(T.Settings_Lesen(XE), Daten_Settings).ActZugId & "", CType(T.Settings_Lesen(XE), Daten_Settings).THotKey_A & ""})
        Dim O As Daten_Options = T.Options_Lesen(XE, 0)
        Assert.Equal({"Alle", "Gueter"}, O.Routes.Select(Function(r) r.Name))
        Assert.Equal("Pfiff", O.Sounds.Single().Name)
        Assert.Equal({"12", "30", "2"}, {CType(T.Weather_Lesen(XE), Daten_Weather).TimeH, CType(T.Weather_Lesen(XE), Daten_Weather).TimeM, CType(T.Weather_Lesen(XE), Daten_Weather).iSeason})
        Dim S As Daten_Schandlaft = T.Schandlaft_Lesen(XE)
        Assert.Equal("Horizont.tga", S.HorizonFile)
        Assert.Equal(3, S.Atlas.Single().TexId)
        Assert.Equal("\LUA\Demo.lua", CType(T.LUA_Lesen(XE), Daten_EEPLua).LUAPath)
        Dim A As Daten_AnimRoll = T.AnimRoll_Lesen(XE, 0, 0, 0, 0, Gleise())
        Assert.Equal({14.0F, -5.0F, 13.0F, 15.0F}, {A.SX, A.SY, A.SX1, A.SX2})

        Dim Lua = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N") & ".lua")
        File.WriteAllText(Lua, "-- Demo" & vbLf & "function EEPMain()" & vbLf & "  if x then" & vbLf & "  end" & vbLf & "  return 1" & vbLf & "end" & vbLf)
        Assert.Equal(5, CType(T._LUA_Lesen(Lua), Daten_LUA).Funktionen.Count)
    End Sub

    <Fact>
    Public Sub Routen_Klaenge_und_Fahrplaene()
        Assert.Equal(2, T.RT_Zaehlen(XE))
        Dim Routen = Enumerable.Range(0, T.RT_Zaehlen(XE)).Select(Function(i) CType(T.RT_Lesen(XE, i), Daten_Routen_Sound)).ToList()
        Assert.Equal("Gueter", T.RTNameSuchen(Routen, 2))
        Assert.Equal("Alle", T.RTNameSuchen(Routen, 99))
        ' Only the entry not yet stored is appended; the count covers the whole list.
        Routen.Add(New Daten_Routen_Sound With {.ID = 3, .Name = "Personen"})
        Assert.Equal(3, T.RT_Schreiben(XE, Routen, 3))
        Assert.Equal(3, T.RT_Zaehlen(XE))
        Assert.Equal({"Alle", "Gueter", "Personen"}, Enumerable.Range(0, 3).Select(Function(i) CType(T.RT_Lesen(XE, i), Daten_Routen_Sound).Name))
        Dim Klaenge = New List(Of Daten_Routen_Sound) From {T.SND_Lesen(XE, 0)}
        T.Sound_Setzen("Glocke", Klaenge)
        Assert.Equal(3, T.SND_Schreiben(XE, Klaenge, 3))
        Assert.Equal("Glocke", CType(T.SND_Lesen(XE, 1), Daten_Routen_Sound).Name)

        Assert.Equal(1, T.TimeTable_Zaehlen(XE))
        Dim F As Daten_TimeTable = T.TimeTable_Lesen(XE, 0)
        Assert.Equal({"Frueh"}, {F.TTName})
        Dim D = F.TTDetails.Single()
        Assert.Equal({1, 2, 5, 7}, {D.Stunde, D.Minute, D.Sekunde, D.Signal})
    End Sub

    <Fact>
    Public Sub Rechenregeln()
        Assert.Equal({1, 3, 0}, T.FarbWerteErmitteln({1, 2, 5}, {0, 0, 0}, {9, 3, 5}))
        Assert.Equal({2, 0, 0}, T.FarbWerteErmitteln({1, 3, 5}, {0, 0, 0}, {9, 3, 5}))
        Assert.Equal({0, 1, 0}, T.FarbeFestlegen(255, 20, 50, 0, 0, 49))
        Assert.Equal({&H1234, 3}, T.BitAuswerten(T.BitSetzen(&H1234, 3)))
        Assert.Equal(5, T.Nr_Pruefen(New List(Of Integer) From {1, 2}, 5))
        Assert.Equal(3, T.Nr_Pruefen(New List(Of Integer) From {1, 2}, 2))
    End Sub

    ''' <summary>
    ''' A model description for the viewer stand-in (stubs/Modellansicht) in a resource folder.
    ''' </summary>
    Friend Shared Function Modell(Ordner As String, Teilpfad As String, ParamArray Zeilen() As String) As String
        Dim Datei = Path.Combine(Ordner, Teilpfad)
        Directory.CreateDirectory(Path.GetDirectoryName(Datei))
        File.WriteAllLines(Datei, Zeilen)
        Return Datei
    End Function

    <Fact>
    Public Sub Zuege_mit_Modelldaten()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Modell(Res, "Rollmaterial/Lok.3dm", "TrackId=1", "Cabin=1", "LOD=0,1000,400,300,200,50", "MaxSpeed=120", "Transmission=4,0.5,3", "Achse=Tuer,0,100")
        Assert.Equal(1, T.ZV_Zaehlen(XE))
        Dim Zug As Daten_ZV = T.ZV_Lesen(XE, 0, New Modellansicht.Modellansicht, Res, True, "", False, 0, 0, 0, Gleise(), True)
        Assert.Equal({4, 1}, {Zug.ZugId, Zug.Route})
        Assert.Equal({13.0F, -5.0F, 11.0F, 15.0F}, {Zug.SX, Zug.SY, Zug.SX1, Zug.SX2})
        Dim Lok = Zug.Rollmaterial.Single()
        Assert.Equal({80, 1000}, {Lok.Masse, Lok.Zugmaschine.Single().Motor.Single().leistung})
        Assert.Equal(2.5F, Lok.Zugmaschine.Single().Getriebe.Single().gang.Single().uebersezung)
        Dim Daten As Daten_Modell_RM = Lok.ModellDetails
        Assert.True(Daten.isCabin)
        Assert.Equal({3, 400, 300, 200, 50, 50}, {Daten.Lod(0).AnzahlLod, Daten.Lod(0).Lod0, Daten.Lod(0).Lod1, Daten.Lod(0).Lod2, Daten.Lod(0).Lod3, Daten.Lod(0).Lod4})
        Assert.Equal({120.0F, 4, 0.5F}, {Daten.Leistung(0).fMaxSpeed, Daten.Leistung(0).iGearCnt, Daten.Leistung(0).fWheelRadius})
        Assert.Equal("Tuer", Daten.Achsen.Single().AchsenName)
        Assert.Equal("#Gueterzug", T.RMNameSuchen(New List(Of Daten_ZV) From {Zug}, 4))
    End Sub

    <Fact>
    Public Sub Signalmodell_nimmt_Achsen_aus_der_INI()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Dim Datei = Modell(Res, "Signale/Hauptsignal.3dm", "TrackId=2")
        File.WriteAllText(Path.Combine(Res, "Signale", "Hauptsignal.ini"), "[FileInfo]" & vbCrLf & "Name_GER=Hauptsignal" & vbCrLf &
                          "[Model_SignalFunc]" & vbCrLf & "Pos01_Fn_Name_GER=Halt" & vbCrLf & "Pos02_Fn_Name_GER=Fahrt" & vbCrLf)
        Dim Daten As Daten_Modell_RM = T.Modell_Auswerten(New Modellansicht.Modellansicht, Datei.Replace("/", "\"), 0, True)
        Assert.Equal(2, Daten.TrackID)
        Assert.Equal({"Halt", "Fahrt"}, Daten.Achsen.Select(Function(a) a.AchsenName))
        Assert.Null(T.Modell_Auswerten(New Modellansicht.Modellansicht, Path.Combine(Res, "fehlt.3dm"), 0, True))
    End Sub

    <Fact>
    Public Sub Gleisstile_aus_dem_Modellkatalog()
        Dim EEP = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "EEP", "EEP11")
        Dim Stile As List(Of Daten_Stile) = T.ListeStileErstellen(EEP)
        Assert.Equal({"Standardgleis", "Rasengleis", "Straße zweispurig", "Kanal"}, Stile.Select(Function(s) s.Name))
        Assert.Equal("\GLEISSTILE\GLEISE\STANDARD.GSB", Stile(0).gsbName)
    End Sub

End Class
