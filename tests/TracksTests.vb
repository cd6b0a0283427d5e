Imports Tracks

''' <summary>
''' Reads the small switch layout from Anlage and checks how its connections become each piece's
''' neighbours.
''' </summary>
Public Class TracksTests

    ' Four straight pieces of 10 m along X in track system 0; piece 2 is a switch whose branch
    ' leads to piece 4.
    Friend Shared Function Anlage() As XElement
        ' TrackSystemNumber 1 is what GL_Lesen reports as GleisSystemID, while the calls address
        ' this system by index 0.
        Dim Gleissystem = <Gleissystem TrackSystemNumber="1" type="Eisenbahn"/>
        For Each Nr In {1, 2, 3, 4}
            ' Pieces 1 to 3 start at x = 0, 1000 and 2000 on y = 500, so each ends where the next
            ' starts. Piece 4 starts at x = 2000 on y = 300 and is joined to piece 2 only through
            ' the EndeAbzweig connection below.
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
        ' The third connection leaves from the switch's branch end, EndeAbzweig, and the test
        ' expects its first end to be read back as the number 2.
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
        ' GL_Lesen takes the connection list as an argument, so all connections are read before
        ' any piece.
        For i = 0 To T.GL_Verbindung_Zaehlen(XE, 0) - 1
            GLV.Add(T.GL_Verbindung_Lesen(XE, 0, i))
        Next
        Assert.Equal(2, GLV(2).GleisAnschluss1)
        Dim Gleise As New List(Of Daten_Gleis)
        For i = 0 To T.GL_Zaehlen(XE, 0) - 1
            Gleise.Add(T.GL_Lesen(0, i, XE, 1, 2, 3, New List(Of Daten_Alle_Modelle), GLV, False))
        Next
        Assert.Equal(4, Gleise.Count)
        ' Each row is {Anfang, Fahrt, Abzweig, KoAbzweig} as track IDs, with 0 meaning no
        ' neighbour. Piece 1 has only piece 2 after it. The switch has 1 before it, 3 straight on
        ' and 4 on the branch. Pieces 3 and 4 both have the switch at their start.
        Dim Nachbarn = Gleise.Select(Function(g) {g.Anfang, g.Fahrt, g.Abzweig, g.KoAbzweig}).ToList()
        Assert.Equal({0, 2, 0, 0}, Nachbarn(0))
        Assert.Equal({1, 3, 4, 0}, Nachbarn(1))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(2))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(3))
        ' Drawing coordinates: file units / 100, Y negated.
        Assert.Equal({10.0F, -5.0F, 20.0F, -5.0F}, {Gleise(1).SX, Gleise(1).SY, Gleise(1).ZX, Gleise(1).ZY})
        ' Zero curvature in Charakteristik makes the piece Gerade, and the file's
        ' TrackSystemNumber 1 becomes its GleisSystemID.
        Assert.True(Gleise(1).Gerade)
        Assert.Equal(1, Gleise(1).GleisSystemID)

        ' Stored from the far tracks' side, the switch's Abzweig and KoAbzweig are found as well.
        XE.Element("Gleissystem").Elements("Gleisverbindung").Last().Remove()
        ' The branch connection is now stored with piece 4 first and the switch's EndeAbzweig
        ' second. A second connection joins piece 1's start to the switch's EndeKoAbzweig, so the
        ' switch appears only as the second end of both.
        XE.Element("Gleissystem").Add(<Gleisverbindung GleisID1="4" Anschluss1="Anfang" GleisID2="2" Anschluss2="EndeAbzweig"/>,
                                      <Gleisverbindung GleisID1="1" Anschluss1="Anfang" GleisID2="2" Anschluss2="EndeKoAbzweig"/>)
        ' The connections changed, so the list handed to GL_Lesen is read again; the earlier GLV
        ' still holds the removed connection.
        GLV = Enumerable.Range(0, T.GL_Verbindung_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Verbindung_Lesen(XE, 0, i), Daten_Verbindung)).ToList()
        Dim Weiche As Daten_Gleis = T.GL_Lesen(0, 1, XE, 1, 2, 3, New List(Of Daten_Alle_Modelle), GLV, False)
        ' Piece 1 now appears twice: as the switch's Anfang, through the unchanged Ende–Anfang
        ' connection, and as its KoAbzweig.
        Assert.Equal({1, 3, 4, 1}, {Weiche.Anfang, Weiche.Fahrt, Weiche.Abzweig, Weiche.KoAbzweig})
    End Sub

End Class

''' <summary>
''' The Tracks readers and writers on TracksAnlage.Voll, one test per kind of layout element.
''' </summary>
Public Class TracksElementTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every test gets its own Voll()
    ''' layout and may change XE without affecting the others.
    ''' </summary>
    Private ReadOnly T As New Tracks.Tracks
    Private ReadOnly XE As XElement = TracksAnlage.Voll()

    ''' <summary>
    ''' Reads the connections, then every track of system index 0, from XE's current content, so
    ''' calling it again after a write shows the result.
    ''' </summary>
    Private Function Gleise() As List(Of Daten_Gleis)
        Dim GLV = Enumerable.Range(0, T.GL_Verbindung_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Verbindung_Lesen(XE, 0, i), Daten_Verbindung)).ToList()
        Return Enumerable.Range(0, T.GL_Zaehlen(XE, 0)).Select(Function(i) CType(T.GL_Lesen(0, i, XE, 0, 0, 0, New List(Of Daten_Alle_Modelle), GLV, False), Daten_Gleis)).ToList()
    End Function

    <Fact>
    Public Sub Gleise_schreiben_und_loeschen()
        Dim Zweites As Daten_Gleis = Gleise()(1)
        Zweites.gsbname = "\Gleisstile\Gleise\Neu.gsb"
        ' Mode 1 writes the curved piece back in place. Track 1 keeps the standard style file, so
        ' only the matching Gleis element changed.
        Assert.Equal(1, T.GL_Schreiben(XE, Zweites, 1))
        Assert.Equal("\Gleisstile\Gleise\Neu.gsb", Gleise()(1).gsbname)
        Assert.Equal("\Gleisstile\Gleise\Standard.gsb", Gleise()(0).gsbname)
        ' Mode 0 appends this connection, so the count goes from Voll's one connection to 2; the
        ' test expects the call itself to return -1.
        Assert.Equal(-1, T.GL_Verbindung_Schreiben(XE, New Daten_Verbindung With {.GleisID1 = 2, .Anschluss1 = "Ende", .GleisID2 = 1, .Anschluss2 = "Anfang"}, 0))
        Assert.Equal(2, T.GL_Verbindung_Zaehlen(XE, 0))
        Assert.Equal("0", T.GL_System_Nr_holen(XE, 1, "11"))
        ' Deleting piece index 1 leaves only track 1, so the piece appended next with mode 3 lands
        ' at index 1, which is why the update below names Index 1.
        Assert.True(T.GL_Loeschen(XE, 0, 1))
        Assert.Equal(1, T.GL_Zaehlen(XE, 0))
        ' An appended piece can be updated; its contact target is stored.
        Dim Neu As New Daten_Gleis With {.GleisSystemID = 1, .GleisID = 9, .clsid = "G", .data = "0", .gsbname = "x"}
        Assert.Equal(3, T.GL_Schreiben(XE, Neu, 3))
        Assert.Equal(1, Neu.GleisSystemID)
        ' Marked as already saved and given the stored index 1, the piece is written with mode 1.
        ' KontaktZiel then appears as a child element, not as an attribute.
        Neu.BereitsGespeichert = True : Neu.Index = 1 : Neu.KontaktZiel = 7
        Assert.Equal(1, T.GL_Schreiben(XE, Neu, 1))
        Assert.Equal("7", XE.<Gleissystem>.<Gleis>(1).<KontaktZiel>.Value)
    End Sub

    <Fact>
    Public Sub Signale_und_ihre_Lage()
        ' Adds a route to the first signal whose six tables each hold one entry, 1. Reading it
        ' gives one route with Target 2 and the track list {1}, and the write below appends track
        ' 2 to that list.
        XE.<Gleissystem>.<Gleis>(0).<Meldung>(0).Add(<Route Target="2" Start="10" Stop="20" Color="1">
                                                         <%= From Tabelle In {"Tracks", "TracksDir", "OpenSignal", "OpenSignalStat", "CloseSignal", "CloseSignalStat"}
                                                             Select New XElement(Tabelle, <Table Count="1" e0="1"/>) %>
                                                     </Route>)
        Dim S1 As Daten_Signal = T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0)
        Dim S2 As Daten_Signal = T.SG_Lesen(XE, 0, 1, 0, 0, 0, 0)
        Assert.Equal({7, 1, 0, 0}, {S1.Key_ID, S1.GleisSystem, S1.GLIndex, S1.SGIndex})
        Assert.Equal({"5"}, S1.Fn)
        Assert.Equal(200.0F, S1.wirkungsdistanz)
        ' Straight track: beside the track by Hofs/2 along the normal; curved track: along the
        ' chord of the arc, on the other side for the opposite direction.
        T.Signal_Berechnen_V_Signal(New List(Of Daten_Signal) From {S1, S2}, Gleise(), False)
        ' Signal 1 stands 300 along track 1, so x = 10 + 300 / 100 = 13. Hofs / 2 = 200 puts it 2
        ' drawing units to the side, so y = -5 - 2 = -7.
        Assert.Equal({13.0F, -7.0F}, {S1.SX, S1.SY})
        Assert.Equal(20.0052, S2.SX, 3)
        Assert.Equal(-3.003, S2.SY, 3)

        ' After the target and track list are changed, mode 1 must not add a second route, and
        ' reading again returns target 5 with the track list {1, 2}.
        S1.stellung = 2
        S1.Route(0).Target = 5
        S1.Route(0).Tracks.Add(2)
        Assert.True(T.SG_Schreiben(XE, S1, 1) >= 0)
        Assert.Single(S1.Route)
        Dim Gelesen As Daten_Signal = T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0)
        Assert.Equal({2, 5}, {Gelesen.stellung, Gelesen.Route.Single().Target})
        Assert.Equal({1, 2}, Gelesen.Route.Single().Tracks)
        ' A second signal for track index 1 is added with mode 3, so that track then counts two
        ' signals and the new one is read at signal index 1.
        Dim Neu As New Daten_Signal With {.GleisSystem = 1, .GLIndex = 1, .SGIndex = 1, .Position = 20, .ParaOderAnti = 0,
                                           .clsid = "S", .name = "\Signale\Vorsignal.3dm", .Key_ID = 9, .stellung = 1, .wirkungsdistanz = 50}
        Assert.Equal(3, T.SG_Schreiben(XE, Neu, 3))
        Assert.Equal(2, T.SG_Zaehlen(XE, 0, 1))
        Assert.Equal({9, 1}, {CType(T.SG_Lesen(XE, 0, 1, 1, 0, 0, 0), Daten_Signal).Key_ID, CType(T.SG_Lesen(XE, 0, 1, 1, 0, 0, 0), Daten_Signal).stellung})
        ' Inserted beside an existing signal, the new one still gets its own Signal element.
        Neu.GleisSystem = 1 : Neu.GLIndex = 0 : Neu.SGIndex = 0 : Neu.Key_ID = 10 : Neu.stellung = 3
        Assert.Equal(3, T.SG_Schreiben(XE, Neu, 3))
        ' Key 7 keeps signal index 0 and its stellung 2, while key 10 is read at index 1 with its
        ' own stellung 3.
        Assert.Equal({7, 2}, {CType(T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0), Daten_Signal).Key_ID, CType(T.SG_Lesen(XE, 0, 0, 0, 0, 0, 0), Daten_Signal).stellung})
        Assert.Equal({10, 3}, {CType(T.SG_Lesen(XE, 0, 0, 1, 0, 0, 0), Daten_Signal).Key_ID, CType(T.SG_Lesen(XE, 0, 0, 1, 0, 0, 0), Daten_Signal).stellung})
    End Sub

    <Fact>
    Public Sub Kontakte_lesen_schreiben_und_legen()
        Assert.Equal(1, T.KP_Zaehlen(XE, 0, 0))
        Dim K As Daten_KP = T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4)
        Assert.Equal({"1", "4"}, {K.GleisID, K.KontaktZiel})
        ' Other contact types get markers 200 before and after the contact on the track.
        Assert.Equal({15.005F, 13.005F, 17.005F, -5.0F}, {K.SX, K.SX1, K.SX2, K.SY})
        ' The contact is at 500.5 along track 1, which starts at x = 10, so x = 10 + 5.005 =
        ' 15.005. The markers lie 2 drawing units either side, at 13.005 and 17.005.
        ' PositionKPBerechnen recomputes the same x from the track list alone.
        Assert.Equal(K.SX, T.PositionKPBerechnen(K, Gleise()).SX)
        K.SetValue = "5"
        ' Mode 1 rewrites the stored contact, as the re-read shows; mode 3 then adds a copy, so
        ' track 1 holds two contacts.
        Assert.Equal(1, T.KP_Schreiben(XE, K, 1))
        Assert.Equal("5", CType(T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4), Daten_KP).SetValue)
        Assert.Equal(1, T.KP_Schreiben(XE, K, 3))
        Assert.Equal(2, T.KP_Zaehlen(XE, 0, 0))
        ' From the contact numbers 4 and 9, the test expects 10, one above the highest.
        Assert.Equal(10, T.KontaktNummerSuchen(New List(Of Daten_KP) From {New Daten_KP With {.KontaktNr = 4}, New Daten_KP With {.KontaktNr = 9}}))

        ' Builds the sound list from the file, which holds only "Pfiff" with ID 1.
        Dim Klaenge = Enumerable.Range(0, T.SND_Zaehlen(XE)).Select(Function(i) CType(T.SND_Lesen(XE, i), Daten_Routen_Sound)).ToList()
        ' A name not in the list gets the next ID, 2, and is added to the list, so Sound_Holen
        ' finds it. An existing name returns its own ID, and with an empty list "Pfiff" gets ID 1.
        ' Sound_Holen returns the name in capitals.
        K.Sound = T.Sound_Setzen("Glocke", Klaenge)
        Assert.Equal(2, CInt(K.Sound))
        Assert.Equal(1, T.Sound_Setzen("Pfiff", Klaenge))
        Assert.Equal(1, T.Sound_Setzen("Pfiff", New List(Of Daten_Routen_Sound)))
        Assert.Equal("GLOCKE", T.Sound_Holen(K, Klaenge))
    End Sub

    <Fact>
    Public Sub Kameras_lesen_schreiben_anlegen_und_loeschen()
        Dim K As Daten_Kamera = T._Kamera_Lesen(XE, 0, 1, 2, 3)
        Assert.Equal({"Bahnhof", "OK"}, {K.name, K.Status})
        ' The static camera at (250, 300) is read as (2.5, -3).
        Assert.Equal({2.5F, -3.0F}, {K.SX, K.SY})

        ' The 3D camera is placed by its Gleisort, 500 along track 1, hence (15, -5). Its
        ' Gleisort2 on track 2 survives the rename and write-back with mode 0.
        Dim K3 As Daten_3DKamera = T._3D_Kamera_Lesen(XE, 0, 0, 0, 0, Gleise())
        Assert.Equal({15.0F, -5.0F}, {K3.SX, K3.SY})
        Dim Liste As New List(Of Daten_3DKamera) From {K3}
        K3.name = "Rundblick"
        T._3D_Kamera_Schreiben(XE, Liste, 0)
        Assert.Equal("Rundblick", CType(T._3D_Kamera_Lesen(XE, 0, 0, 0, 0, Gleise()), Daten_3DKamera).name)
        Assert.Equal({"1", "2"}, {XE.<Kamera3D>.<Kammera>.<Gleisort>.@gleisID, XE.<Kamera3D>.<Kammera>.<Gleisort2>.@gleisID})
        ' _3D_Kamera_Neu adds a camera built from list entry 0, so the count becomes 2 and the new
        ' one stands on track 1. Deleting index 1 removes it again.
        T._3D_Kamera_Neu(XE, Liste, 0)
        Assert.Equal(2, T._3D_Kamera_Zaehlen(XE))
        Assert.Equal(1, CType(T._3D_Kamera_Lesen(XE, 1, 0, 0, 0, Gleise()), Daten_3DKamera).Gleisort_gleisID)
        Assert.True(T._3D_Kamera_Loeschen(XE, 1))
        Assert.Equal(1, T._3D_Kamera_Zaehlen(XE))
    End Sub

    <Fact>
    Public Sub Gebaeude_und_Kollektoren()
        ' The error log lies in the test's base directory; deleting it first means the Contains
        ' check below sees only what this run writes.
        Dim Log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Fehler.log")
        If File.Exists(Log) Then File.Delete(Log)
        Assert.Equal(2, T.GO_Zaehlen(XE, 0))
        Dim Haus As Daten_GO_Immobilie = T.GO_Einlesen(XE, 0, 0, 0, 0, 0, "", False)
        Dim DKW As Daten_GO_Immobilie = T.GO_Einlesen(XE, 0, 1, 0, 0, 0, "", False)
        ' A building without collector is written to the error log; one with a collector is Moko.
        Assert.Contains("\Immobilien\Haus.3dm", File.ReadAllText(Log))
        Assert.Equal({ImmoTyp.Immobilie, ImmoTyp.Moko}, {Haus.Typ, DKW.Typ})
        ' The house at (2500, 1000) is drawn at (25, -10).
        Assert.Equal({25.0F, -10.0F}, {Haus.SX, Haus.SY})

        Dim Kollektor As Daten_Kollektor = T.Kollektor_Lesen(XE, 0)
        Assert.Equal({1, 2}, Kollektor.Gleis.Select(Function(k) k.gleisID))
        Dim G = Gleise()
        ' Collector 9 lists tracks 1 and 2, so both pieces get the DKW's ImmoIdx 5 and collector
        ' ID 9.
        T.ImmoIDXuGleiszuordnen(G, New List(Of Daten_GO_Immobilie) From {Haus, DKW}, New List(Of Daten_Kollektor) From {Kollektor})
        Assert.Equal({5, 9, 5, 9}, {G(0).ImmoIDX, G(0).KollektorID, G(1).ImmoIDX, G(1).KollektorID})
        ' Starting from track 1, DKW_Analyse reports the DKW's DKWType 1 and weichenstellung 2 and
        ' lists the collector's tracks 1 and 2.
        Dim Analyse = T.DKW_Analyse(G(0), G, New List(Of Daten_GO_Immobilie) From {Haus, DKW}, New List(Of Daten_Kollektor) From {Kollektor})
        Assert.Equal({1, 2}, {Analyse.DKWType, Analyse.WeichenstellungDKW})
        Assert.Equal({1, 2}, Analyse.ListeDKWGleise)

        Assert.Equal("0", T.IM_Nr_holen(XE, 1))
        Dim Immo As Immo = CType(T.Immo_Einlesen(XE, 0, 0), Daten_Immobilien).Immobilien.Single()
        Assert.Equal({"\Immobilien\Haus.3dm", "4"}, {Immo.gsbname, Immo.ImmoIdx})
        ' Immo_Einlesen keeps file units, so PosX is 2500, not 25.
        Assert.Equal(2500.0, Immo.PosX)
        ' Mode 2 is expected to return 2 and leave one building where there were two; used on the
        ' collector, it leaves no Kollektor element at all.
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
        ' The good at (250, 250) is read as (2.5, -2.5).
        Assert.Equal({2.5F, -2.5F}, {Gut.SX, Gut.SY})
    End Sub

    <Fact>
    Public Sub Einstellungen_Wetter_Landschaft_LUA_und_Animation()
        Assert.Equal({"1", "4", "7"}, {CType(T.Settings_Lesen(XE), Daten_Settings).TrainElect & "", CType(T.Settings_Lesen(XE), Daten_Settings).ActZugId & "", CType(T.Settings_Lesen(XE), Daten_Settings).THotKey_A & ""})
        Dim O As Daten_Options = T.Options_Lesen(XE, 0)
        ' The numbered RouteId_n/RouteName_n and SndId_n/SndName_n attributes become lists, here
        ' two routes and one sound, in index order.
        Assert.Equal({"Alle", "Gueter"}, O.Routes.Select(Function(r) r.Name))
        Assert.Equal("Pfiff", O.Sounds.Single().Name)
        Assert.Equal({"12", "30", "2"}, {CType(T.Weather_Lesen(XE), Daten_Weather).TimeH, CType(T.Weather_Lesen(XE), Daten_Weather).TimeM, CType(T.Weather_Lesen(XE), Daten_Weather).iSeason})
        Dim S As Daten_Schandlaft = T.Schandlaft_Lesen(XE)
        Assert.Equal("Horizont.tga", S.HorizonFile)
        Assert.Equal(3, S.Atlas.Single().TexId)
        Assert.Equal("\LUA\Demo.lua", CType(T.LUA_Lesen(XE), Daten_EEPLua).LUAPath)
        ' The animated element is 400 along track 1, giving x = 14. Its ends lie 100 before and
        ' after it, at 13 and 15.
        Dim A As Daten_AnimRoll = T.AnimRoll_Lesen(XE, 0, 0, 0, 0, Gleise())
        Assert.Equal({14.0F, -5.0F, 13.0F, 15.0F}, {A.SX, A.SY, A.SX1, A.SX2})

        ' The temporary script has a GUID in its name, so runs do not share it. It is rewritten
        ' for each case: a six-line script from which the test expects 5 entries, one assignment
        ' line giving one entry, and an empty file giving none.
        Dim Lua = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N") & ".lua")
        File.WriteAllText(Lua, "-- Demo" & vbLf & "function EEPMain()" & vbLf & "  if x then" & vbLf & "  end" & vbLf & "  return 1" & vbLf & "end" & vbLf)
        Assert.Equal(5, CType(T._LUA_Lesen(Lua), Daten_LUA).Funktionen.Count)
        File.WriteAllText(Lua, "functions = {}" & vbLf)
        Assert.Single(CType(T._LUA_Lesen(Lua), Daten_LUA).Funktionen)
        File.WriteAllText(Lua, "")
        Assert.Empty(CType(T._LUA_Lesen(Lua), Daten_LUA).Funktionen)
    End Sub

    <Fact>
    Public Sub Routen_Klaenge_und_Fahrplaene()
        Assert.Equal(2, T.RT_Zaehlen(XE))
        Dim Routen = Enumerable.Range(0, T.RT_Zaehlen(XE)).Select(Function(i) CType(T.RT_Lesen(XE, i), Daten_Routen_Sound)).ToList()
        ' ID 2 finds "Gueter", and the test expects "Alle" for the unknown ID 99.
        Assert.Equal("Gueter", T.RTNameSuchen(Routen, 2))
        Assert.Equal("Alle", T.RTNameSuchen(Routen, 99))
        ' Only the entry not yet stored is appended; the count covers the stored entries.
        Routen.Add(New Daten_Routen_Sound With {.ID = 3, .Name = "Personen"})
        Routen.Add(New Daten_Routen_Sound With {.ID = 4, .Name = "Weg", .zuLoeschen = True})
        ' The added "Weg" is marked zuLoeschen and is not written, so the stored names end with
        ' "Personen" and the count is 3.
        Assert.Equal(3, T.RT_Schreiben(XE, Routen, 3))
        Assert.Equal(3, T.RT_Zaehlen(XE))
        Assert.Equal({"Alle", "Gueter", "Personen"}, Enumerable.Range(0, 3).Select(Function(i) CType(T.RT_Lesen(XE, i), Daten_Routen_Sound).Name))
        ' The same holds for sounds. Sound_Setzen adds "Glocke" with the next ID, the entry marked
        ' zuLoeschen is dropped, and the stored list becomes Pfiff, Glocke.
        Dim Klaenge = New List(Of Daten_Routen_Sound) From {T.SND_Lesen(XE, 0)}
        T.Sound_Setzen("Glocke", Klaenge)
        Klaenge.Add(New Daten_Routen_Sound With {.ID = 9, .Name = "Weg", .zuLoeschen = True})
        Assert.Equal(3, T.SND_Schreiben(XE, Klaenge, 3))
        Assert.Equal("Glocke", CType(T.SND_Lesen(XE, 1), Daten_Routen_Sound).Name)
        Assert.Equal(2, T.SND_Zaehlen(XE))

        Assert.Equal(1, T.TimeTable_Zaehlen(XE))
        Dim F As Daten_TimeTable = T.TimeTable_Lesen(XE, 0)
        Assert.Equal({"Frueh"}, {F.TTName})
        Dim D = F.TTDetails.Single()
        ' TTTime_0_0 = 3725 seconds splits into 1 h, 2 min and 5 s (3600 + 120 + 5), and
        ' TTSignal_0_0 gives signal 7.
        Assert.Equal({1, 2, 5, 7}, {D.Stunde, D.Minute, D.Sekunde, D.Signal})
    End Sub

    <Fact>
    Public Sub Rechenregeln()
        Assert.Equal({1, 3, 0}, T.FarbWerteErmitteln({1, 2, 5}, {0, 0, 0}, {9, 3, 5}))
        ' With the same second and third arrays, raising the first array's middle entry from 2 to
        ' 3 moves the expected result from {1, 3, 0} to {2, 0, 0}.
        Assert.Equal({2, 0, 0}, T.FarbWerteErmitteln({1, 3, 5}, {0, 0, 0}, {9, 3, 5}))
        Assert.Equal({0, 1, 0}, T.FarbeFestlegen(255, 20, 50, 0, 0, 49))
        ' BitAuswerten undoes BitSetzen: the pair &H1234 and 3 comes back unchanged.
        Assert.Equal({&H1234, 3}, T.BitAuswerten(T.BitSetzen(&H1234, 3)))
        ' A number not in the list is returned as given; 2 is already in {1, 2}, and the test
        ' expects 3 for it.
        Assert.Equal(5, T.Nr_Pruefen(New List(Of Integer) From {1, 2}, 5))
        Assert.Equal(3, T.Nr_Pruefen(New List(Of Integer) From {1, 2}, 2))
    End Sub

    ''' <summary>
    ''' Points at parameter 0 and along the arc: track 1 is straight from (10, -5), track 2 curves
    ''' from (20, -5) with radius 100 (drawing units are file units / 100, Y negated).
    ''' </summary>
    <Fact>
    Public Sub Lage_am_Gleisanfang_und_im_Bogen()
        Dim G = Gleise()
        ' Train, contact and animated element at parameter 0 stand at the start of the piece.
        XE.<Fuhrpark>.<Zugverband>.<Gleisort>.@parameter = "0"
        Dim Zug As Daten_ZV = T.ZV_Lesen(XE, 0, Nothing, "", False, "", False, 0, 0, 0, G, True)
        Assert.Equal({10.0F, -5.0F}, {Zug.SX, Zug.SY})
        ' Moved to track 2 at parameter 0, the train is read at that track's start, (20, -5).
        XE.<Fuhrpark>.<Zugverband>.<Gleisort>.@gleisID = "2"
        Zug = T.ZV_Lesen(XE, 0, Nothing, "", False, "", False, 0, 0, 0, G, True)
        Assert.Equal({20.0F, -5.0F}, {Zug.SX, Zug.SY})
        XE.<Gleissystem>.<Gleis>.<Kontakt>.@Position = "0"
        Dim K As Daten_KP = T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4)
        ' A contact at 0 has its markers 2 units either side, at 8 and 12.
        Assert.Equal({10.0F, 8.0F, 12.0F, -5.0F}, {K.SX, K.SX1, K.SX2, K.SY})
        Assert.Equal(10.0F, T.PositionKPBerechnen(K, G).SX)
        ' PositionKPBerechnen takes the track from K.GleisID, so setting it to 2 moves the contact
        ' to (20, -5) without reading XE again.
        K.GleisID = 2
        Assert.Equal({20.0F, -5.0F}, {T.PositionKPBerechnen(K, G).SX, K.SY})
        XE.<AnimRoll>.<AnimElement>.<Gleisort>.@parameter = "0"
        Assert.Equal(10.0F, CType(T.AnimRoll_Lesen(XE, 0, 0, 0, 0, G), Daten_AnimRoll).SX)

        ' An animated element's ends lie 100 before and after it on the same circle.
        XE.<AnimRoll>.<AnimElement>.<Gleisort>.@gleisID = "2"
        XE.<AnimRoll>.<AnimElement>.<Gleisort>.@parameter = "100"
        ' Track 2 has a radius of 1 drawing unit, and parameter 100 puts the ends at arc 0 and
        ' 200, i.e. at 0 and 2 rad. The start is (20, -5). The end is (20 + sin 2, -5 - (1 - cos
        ' 2)) = (20.909, -6.416) on the circle with centre (20, -6).
        Dim A As Daten_AnimRoll = T.AnimRoll_Lesen(XE, 0, 0, 0, 0, G)
        Assert.Equal({20.0, -5.0, 20.909, -6.416}, {Math.Round(A.SX1, 3), Math.Round(A.SY1, 3), Math.Round(A.SX2, 3), Math.Round(A.SY2, 3)})

        ' A route's first track, curved, starts at the route's start distance in either direction.
        Dim Route As New Daten_SG_Routen With {.Start = 0, .StopS = 100}
        Route.Tracks.Add(2)
        Route.TracksDir.Add(1)
        Dim Signal As New Daten_Signal
        Signal.Route.Add(Route)
        T.GL_FS_Berechnen(G, New List(Of Daten_Signal) From {Signal}, 0)
        Assert.Equal({20.0F, -5.0F}, {G(1).SX1, G(1).SY1})
        Route.Start = 50
        Route.TracksDir(0) = 0
        ' Start 50 is 0.5 rad on the same circle: (20 + sin 0.5, -5 - (1 - cos 0.5)) = (20.479,
        ' -5.122).
        T.GL_FS_Berechnen(G, New List(Of Daten_Signal) From {Signal}, 0)
        Assert.Equal({20.479, -5.122}, {Math.Round(G(1).SX1, 3), Math.Round(G(1).SY1, 3)})

        ' A type &H8000 contact gets a point on each side: on a curve, one on the circle 200 inside
        ' the track, one 200 outside. Track 2 turned to run along +Y has its centre at (19, -5).
        Dim Zweites = XE.<Gleissystem>.<Gleis>(1)
        ' Setting the second vector to (0, 1) and the third to (-1, 0) gives track 2 a quarter
        ' turn, so it runs along +Y from its start.
        Zweites.<Dreibein>.<Vektor>(1).@x = "0" : Zweites.<Dreibein>.<Vektor>(1).@y = "1"
        Zweites.<Dreibein>.<Vektor>(2).@x = "-1" : Zweites.<Dreibein>.<Vektor>(2).@y = "0"
        ' The contact is a copy of track 1's, moved to 60 and given SetType &H8000, then read for
        ' track index 1 with length 157.
        Zweites.Add(New XElement(XE.<Gleissystem>.<Gleis>.<Kontakt>(0)))
        Zweites.<Kontakt>.@Position = "60"
        Zweites.<Kontakt>.@SetType = CStr(&H8000)
        Dim Beidseits As Daten_KP = T.KP_Lesen(XE, 0, 1, 0, 2, 157, 0, 0, 0, 5)
        Dim Abstand = Function(X As Single, Y As Single) Math.Round(Math.Sqrt((X - 19) ^ 2 + (Y + 5) ^ 2), 3)
        ' With a radius of 1 drawing unit, points 200 (2 units) inside and outside lie 2 - 1 = 1
        ' and 1 + 2 = 3 from the centre.
        Assert.Equal({1.0, 3.0}, {Abstand(Beidseits.SX1, Beidseits.SY1), Abstand(Beidseits.SX2, Beidseits.SY2)})
    End Sub

    ''' <summary>
    ''' Under a culture with a decimal comma the file's "." is still read and written as the
    ''' decimal point, and free text keeps its commas.
    ''' </summary>
    <Fact>
    Public Sub Dezimalwerte_unter_deutscher_Kultur()
        ' The thread culture is saved and put back in Finally, so de-DE does not carry over to
        ' later code on this thread even when an assertion fails.
        Dim Vorher = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            XE.<Fuhrpark>.<Zugverband>.@Geschwindigkeit = "40.5"
            XE.<Fuhrpark>.<Zugverband>.<Rollmaterial>.@bremsung = "0.5"
            Dim Zug As Daten_ZV = T.ZV_Lesen(XE, 0, Nothing, "", False, "", False, 0, 0, 0, Gleise(), True)
            ' Both values are stored with "." and the test expects 40.5 and 0.5, not a
            ' culture-dependent reading.
            Assert.Equal({40.5F, 0.5F}, {Zug.Geschwindigkeit, Zug.Rollmaterial.Single().bremsung})
            XE.<Gebaeudesammlung>.<Immobile>.@TipBGCR = "0.5"
            XE.<Gebaeudesammlung>.<Immobile>.@Swim = "1.5"
            Dim Haus As Daten_GO_Immobilie = T.GO_Einlesen(XE, 0, 0, 0, 0, 0, "", False)
            Assert.Equal({0.5F, 1.5F}, {Haus.TipBGCR, Haus.Swim})
            XE.<AnimRoll>.<AnimElement>.<Gleisort>.@parameter = "400.5"
            Assert.Equal(14.0F, CType(T.AnimRoll_Lesen(XE, 0, 0, 0, 0, Gleise()), Daten_AnimRoll).SX)

            Dim K As Daten_KP = T.KP_Lesen(XE, 0, 0, 0, 1, 1000, 0, 0, 0, 4)
            ' KontaktDist is given a comma; the copy appended with mode 3 stores it as "1.5" and
            ' keeps Position as "500.5".
            K.KontaktDist = "1,5"
            Assert.Equal(1, T.KP_Schreiben(XE, K, 3))
            Dim Neu = XE.<Gleissystem>.<Gleis>.<Kontakt>(1)
            Assert.Equal({"500.5", "1.5"}, {Neu.@Position, Neu.@KontaktDist})
            Dim Weiche = Gleise()(1)
            ' TipTxt is free text and is written unchanged, comma included.
            Weiche.TipTxt = "Weiche 3, links"
            Assert.Equal(1, T.GL_Schreiben(XE, Weiche, 1))
            Assert.Equal("Weiche 3, links", XE.<Gleissystem>.<Gleis>(1).@TipTxt)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Vorher
        End Try
    End Sub

    ''' <summary>
    ''' A viewer stand-in whose texture call fails once, as a control that is still loading may.
    ''' </summary>
    Private Class Stockend
        Inherits Modellansicht.Modellansicht
        ''' <summary>
        ''' False until the first call, which sets it and throws; every later call goes to the base
        ''' viewer.
        ''' </summary>
        Private Versucht As Boolean
        Public Shadows Function GetUserTextureInfo(ByRef T1 As Boolean, ByRef T2 As Boolean, ByRef T3 As Boolean) As Boolean
            If Not Versucht Then
                Versucht = True
                Throw New InvalidOperationException()
            End If
            Return MyBase.GetUserTextureInfo(T1, T2, T3)
        End Function
    End Class

    <Fact>
    Public Sub Modell_abfragen_wiederholt_begrenzt()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        ' A pass that fails after the LOD was read starts again with an empty model.
        Dim Daten As Daten_Modell_RM = T.Modell_Auswerten(New Stockend, Modell(Res, "Signale/Lok.3dm", "TrackId=1", "LOD=0,1000,400,300,200,50").Replace("/", "\"), 500, True)
        Assert.Single(Daten.Lod)
        ' A model that never reports its track ID is given up once WarteZeit has passed.
        Dim Laden = Threading.Tasks.Task.Run(Function() T.Modell_Auswerten(New Modellansicht.Modellansicht, Modell(Res, "Leer.3dm", "TrackId=-1"), 500, True))
        Assert.True(Laden.Wait(10000))
        ' The model's TrackId=-1 comes back as TrackID -1.
        Assert.Equal(-1, CType(Laden.Result, Daten_Modell_RM).TrackID)
    End Sub

    ''' <summary>
    ''' Builds a piece directly as Daten_Gleis, without XML: position in file units, direction +X,
    ''' normal +Y and length 1000. Curvature is given, and so are the IDs of the pieces at its start
    ''' (Anfang) and straight on (Fahrt).
    ''' </summary>
    Private Shared Function Stueck(ID As Integer, X As Single, Y As Single, Kruemmung As Single, Anfang As Integer, Fahrt As Integer) As Daten_Gleis
        Return New Daten_Gleis With {.GleisID = ID, .GleisSystemID = 1, .PosX = X, .PosY = Y, .DirX = 1, .NorY = 1, .Kruemmung = Kruemmung, .Laenge = 1000, .Anfang = Anfang, .Fahrt = Fahrt}
    End Function

    ''' <summary>
    ''' Builds a signal of system 1 on track Gleis. StopAt 10 and Hofs 400 are fixed, so each such
    ''' signal's side offset Hofs / 2 is 200.
    ''' </summary>
    Private Shared Function Sg(Gleis As Integer, Richtung As Integer, Position As Single, Distanz As Single) As Daten_Signal
        Return New Daten_Signal With {.GleisID = Gleis, .GleisSystem = 1, .ParaOderAnti = Richtung, .Position = Position, .wirkungsdistanz = Distanz, .StopAt = 10, .Hofs = 400}
    End Function

    ''' <summary>
    ''' Pole, stop and sighting points: each signal on its own track, each one computed afresh.
    ''' </summary>
    <Fact>
    Public Sub Signalpunkte_je_Signal()
        Dim G = Gleise()
        Dim Mast = Sg(1, 0, 300, 200)
        T.Signal_Berechnen_FS_Signal(New List(Of Daten_Signal) From {Mast}, G, False)
        ' The pole stands 300 along track 1, so x = 10 + 3 = 13, and 1 file unit (0.01 drawing
        ' units) beside the track, so y = -5.01.
        Assert.Equal({13.0, -5.01}, {Math.Round(Mast.SX1, 3), Math.Round(Mast.SY1, 3)})

        ' Stop points: the first signal's walk ends, the second one's reaches the cap and gets none,
        ' the third one's track is not among the selected tracks, so it is placed on its own.
        Dim Erstes = Sg(1, 1, 900, 500), Zweites = Sg(1, 0, 100, 5000), Drittes = Sg(2, 0, 60, 200)
        G(1).Markiert = True
        T.Signal_Berechnen_H_Abstand(New List(Of Daten_Signal) From {Erstes, Zweites, Drittes}, G, False)
        Assert.NotEqual(0.0F, Erstes.SX3)
        Assert.Equal({0.0F, 0.0F}, {Zweites.SX3, Zweites.SX4})
        Assert.NotEqual(0.0F, Drittes.SX3)

        ' On a following curved track entered at its start, the stop marker runs from the line 1
        ' beside the track to the one Hofs / 2 beside it.
        Dim Bogen = {Stueck(2, 1000, 0, 0.001, 1, 5), Stueck(1, 0, 0, 0, 5, 0)}.ToList()
        Dim Halt = Sg(1, 0, 100, 300)
        T.Signal_Berechnen_H_Abstand(New List(Of Daten_Signal) From {Halt}, Bogen, False)
        ' The marker runs from 1 to Hofs / 2 = 200 beside the track, a length of 199 file units,
        ' or 1.99 drawing units.
        Assert.Equal(1.99, Math.Sqrt((Halt.SX3 - Halt.SX4) ^ 2 + (Halt.SY3 - Halt.SY4) ^ 2), 2)

        ' Sighting markers on a following track entered at its start lie 280 apart along it; a
        ' signal whose walk reaches the cap gets none.
        Dim Folge = {Stueck(1, 0, 0, 0, 2, 0), Stueck(2, 0, 2000, 0, 1, 0)}.ToList()
        Dim Sicht = Sg(1, 0, 100, 300), Ohne = Sg(2, 1, 500, 5000)
        T.Signal_Berechnen_H_Signal(New List(Of Daten_Signal) From {Sicht, Ohne}, Folge, False)
        ' The markers are 280 file units apart, 2.8 drawing units, at 2.0 and 4.8; the signal
        ' whose distance of 5000 reaches the cap keeps zeros.
        Assert.Equal({2.0, 4.8}, {Math.Round(Sicht.SX1, 3), Math.Round(Sicht.SX2, 3)})
        Assert.Equal({0.0F, 0.0F}, {Ohne.SX1, Ohne.SX2})
    End Sub

    ''' <summary>
    ''' A model description for the viewer stand-in (stubs/Modellansicht) in a resource folder.
    ''' </summary>
    Friend Shared Function Modell(Ordner As String, Teilpfad As String, ParamArray Zeilen() As String) As String
        ' Creates the folders of Teilpfad below Ordner, writes one line per entry of Zeilen and
        ' returns the full path; some callers replace the "/" of Teilpfad with "\".
        Dim Datei = Path.Combine(Ordner, Teilpfad)
        Directory.CreateDirectory(Path.GetDirectoryName(Datei))
        File.WriteAllLines(Datei, Zeilen)
        Return Datei
    End Function

    <Fact>
    Public Sub Zuege_mit_Modelldaten()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        ' The model goes to Rollmaterial/Lok.3dm, matching the rolling stock's typ, and ZV_Lesen
        ' gets the viewer and the folder Res to load its details.
        Modell(Res, "Rollmaterial/Lok.3dm", "TrackId=1", "Cabin=1", "LOD=0,1000,400,300,200,50", "MaxSpeed=120", "Transmission=4,0.5,3", "Achse=Tuer,0,100")
        Assert.Equal(1, T.ZV_Zaehlen(XE))
        Dim Zug As Daten_ZV = T.ZV_Lesen(XE, 0, New Modellansicht.Modellansicht, Res, True, "", False, 0, 0, 0, Gleise(), True)
        Assert.Equal({4, 1}, {Zug.ZugId, Zug.Route})
        ' The train stands 300 along track 1, so x = 13, and its ends lie 2 units either side, at
        ' 11 and 15.
        Assert.Equal({13.0F, -5.0F, 11.0F, 15.0F}, {Zug.SX, Zug.SY, Zug.SX1, Zug.SX2})
        Dim Lok = Zug.Rollmaterial.Single()
        Assert.Equal({80, 1000}, {Lok.Masse, Lok.Zugmaschine.Single().Motor.Single().leistung})
        Assert.Equal(2.5F, Lok.Zugmaschine.Single().Getriebe.Single().gang.Single().uebersezung)
        Dim Daten As Daten_Modell_RM = Lok.ModellDetails
        Assert.True(Daten.isCabin)
        ' From the LOD line with four non-zero distances (400, 300, 200, 50), the test expects 3
        ' levels, with Lod4 repeating 50. The second model, with only 400 and 300 non-zero, is
        ' expected to give 1.
        Assert.Equal({3, 400, 300, 200, 50, 50}, {Daten.Lod(0).AnzahlLod, Daten.Lod(0).Lod0, Daten.Lod(0).Lod1, Daten.Lod(0).Lod2, Daten.Lod(0).Lod3, Daten.Lod(0).Lod4})
        Dim Zwei = T.Modell_Auswerten(New Modellansicht.Modellansicht, Modell(Res, "Signale/Wagen.3dm", "TrackId=1", "LOD=0,1000,400,300,0,0").Replace("/", "\"), 0, True).Lod(0)
        Assert.Equal({1, 400, 300, 0}, {Zwei.AnzahlLod, Zwei.Lod0, Zwei.Lod1, Zwei.Lod2})
        ' MaxSpeed gives fMaxSpeed, and the first two Transmission values give the gear count 4
        ' and the wheel radius 0.5.
        Assert.Equal({120.0F, 4, 0.5F}, {Daten.Leistung(0).fMaxSpeed, Daten.Leistung(0).iGearCnt, Daten.Leistung(0).fWheelRadius})
        Assert.Equal("Tuer", Daten.Achsen.Single().AchsenName)
        ' RMNameSuchen finds the train by ZugId 4 and returns its name.
        Assert.Equal("#Gueterzug", T.RMNameSuchen(New List(Of Daten_ZV) From {Zug}, 4))
    End Sub

    <Fact>
    Public Sub Signalmodell_nimmt_Achsen_aus_der_INI()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Dim Datei = Modell(Res, "Signale/Hauptsignal.3dm", "TrackId=2")
        ' An INI beside the model, with the same base name, supplies the signal function names;
        ' they become the model's Achsen in Pos01, Pos02 order.
        File.WriteAllText(Path.Combine(Res, "Signale", "Hauptsignal.ini"), "[FileInfo]" & vbCrLf & "Name_GER=Hauptsignal" & vbCrLf &
                          "[Model_SignalFunc]" & vbCrLf & "Pos01_Fn_Name_GER=Halt" & vbCrLf & "Pos02_Fn_Name_GER=Fahrt" & vbCrLf)
        Dim Daten As Daten_Modell_RM = T.Modell_Auswerten(New Modellansicht.Modellansicht, Datei.Replace("/", "\"), 0, True)
        Assert.Equal(2, Daten.TrackID)
        Assert.Equal({"Halt", "Fahrt"}, Daten.Achsen.Select(Function(a) a.AchsenName))
        ' A model file that does not exist yields Nothing.
        Assert.Null(T.Modell_Auswerten(New Modellansicht.Modellansicht, Path.Combine(Res, "fehlt.3dm"), 0, True))
    End Sub

    <Fact>
    Public Sub Gleisstile_aus_dem_Modellkatalog()
        ' Goes four folders up from the test's base directory to the stubs tree that holds an
        ' EEP11 folder.
        Dim EEP = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "EEP", "EEP11")
        Dim Stile As List(Of Daten_Stile) = T.ListeStileErstellen(EEP)
        Assert.Equal({"Standardgleis", "Rasengleis", "Straße zweispurig", "Kanal"}, Stile.Select(Function(s) s.Name))
        ' The test expects gsbName in capitals with a leading backslash.
        Assert.Equal("\GLEISSTILE\GLEISE\STANDARD.GSB", Stile(0).gsbName)
    End Sub

End Class
