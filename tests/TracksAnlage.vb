''' <summary>
''' A small layout with one element of every kind the Tracks readers take: two tracks (straight
''' and curved) with a signal each and a contact, buildings and a collector, cameras, goods, a
''' train, options, settings, weather, landscape, LUA, an animation and a timetable.
''' </summary>
Friend Module TracksAnlage

    ''' <summary>
    ''' Builds the frame each placed element in Voll carries. The first vector is the position (X,
    ''' Y, 0) in file units, and the next three are the unit x, y and z axes, so nothing is turned.
    ''' The readers' drawing coordinates are file units / 100 with Y negated, so Dreibein(1000, 500)
    ''' is read back as (10, -5).
    ''' </summary>
    Private Function Dreibein(X As Double, Y As Double) As XElement
        Return <Dreibein>
                   <Vektor x=<%= X %> y=<%= Y %> z="0"/>
                   <Vektor x="1" y="0" z="0"/>
                   <Vektor x="0" y="1" z="0"/>
                   <Vektor x="0" y="0" z="1"/>
               </Dreibein>
    End Function

    ''' <summary>
    ''' Builds a signal element at distance Position along its track; Richtung becomes ParaOderAnti
    ''' and Key goes into Key_Id. Hofs is fixed at 400, which the tests use when they expect a
    ''' signal 200 beside a straight track. The single function Fn01="5" with Count="1" is read back
    ''' as Fn {"5"}, and wirkungsdistanz 200 as 200.0.
    ''' </summary>
    Private Function Meldung(Key As Integer, Position As String, Richtung As Integer) As XElement
        Return <Meldung Position=<%= Position %> ParaOderAnti=<%= Richtung %> fireOnPara="1" fireOnAnti="0" clsid="S" name="\Signale\Hauptsignal.3dm"
                   Key_Id=<%= Key %> Hofs="400" Vofs="0" TipTxt="" TipBGCR="1" TipBGCG="1" TipBGCB="1" Routes="0">
                   <KontaktZiel>0</KontaktZiel>
                   <Signal stellung="1" wirkungsdistanz="200" StopAt="10" Delay="0" ActDelay="0" SignalData="0" Count="1" Fn01="5"/>
               </Meldung>
    End Function

    ''' <summary>
    ''' Track 1 is straight and 1000 long from (1000, 500), so in drawing units it runs from (10,
    ''' -5) to (20, -5). Track 2 starts there with curvature 0.01, i.e. radius 100, and its length
    ''' 157.08 = 100 · π / 2 makes it a quarter circle. The Gleisverbindung ties the end of 1 to the
    ''' start of 2. Signal key 7 stands at 300 on track 1, and key 8 stands at 60 on track 2 in the
    ''' other direction. The contact at 500.5 has KontaktZiel 4 and SetType 2.
    ''' </summary>
    Friend Function Voll() As XElement
        ' The tests rely on cross-references here. The DKW building (ImmoIdx 5) names collector 9,
        ' whose tracks are 1 and 2, while the house has kollektorID 0. The train's ZugID 4 is also
        ' the Settings' ActZugId and the timetable's VehicleId_0, and timetable signal 7 is the
        ' first signal's key. TTTime 3725 seconds reads as 1 h 2 min 5 s. The 3D camera, the train
        ' and the animated element sit on track 1 at 500, 300 and 400.
        Return <sutrackp>
                   <Gleissystem TrackSystemNumber="1">
                       <Gleis GleisID="1" clsid="G" data="0" stil="1" gsbname="\Gleisstile\Gleise\Standard.gsb" Key_Id="0">
                           <%= Dreibein(1000, 500) %>
                           <Anfangsfuehrungsverdrehung Wert="0"/>
                           <Charakteristik Kruemmung="0" Torsion="0" Fuehrungsverdrehung="0" Kurve="0" Laenge="1000"/>
                           <%= Meldung(7, "300", 0) %>
                           <Kontakt Position="500.5" ParaOderAnti="1" fireOnPara="1" fireOnAnti="0" Teiler="1" ActTeiler="0" TrainSide="0" Route="0"
                               Route2="0" SetType="2" SetValue="3" Delay="0" ActDelay="0" TrainID="0" TrainID2="0" Light="0" LastTrainID="0" LastOfs="0"
                               ConnectF="0" ConnectR="0" VolDist="0" zuStellung="0" Wartender="0" AxisPos="0" AxisFilter="" NameFilter="" TrainNewName=""
                               KontaktDist="0" TrainDist="0" LuaFn="" Group="0" SignalData="0" KontaktZiel="4" Wechseln="0" clsid="K" TipTxt=""
                               TipBGCR="1" TipBGCG="1" TipBGCB="1" TipShow="1"/>
                       </Gleis>
                       <Gleis GleisID="2" clsid="G" data="0" stil="1" gsbname="\Gleisstile\Gleise\Standard.gsb" Key_Id="3">
                           <%= Dreibein(2000, 500) %>
                           <Anfangsfuehrungsverdrehung Wert="0"/>
                           <Charakteristik Kruemmung="0.01" Torsion="0" Fuehrungsverdrehung="0" Kurve="0" Laenge="157.08"/>
                           <%= Meldung(8, "60", 1) %>
                       </Gleis>
                       <Gleisverbindung GleisID1="1" Anschluss1="Ende" GleisID2="2" Anschluss2="Anfang"/>
                   </Gleissystem>
                   <Gebaeudesammlung GebaudesammlungID="1">
                       <Immobile gsbname="\Immobilien\Haus.3dm" ImmoIdx="4" kollektorID="0" Key_Id="11" Smoke="0" Fire="0" Light="1" Swim="0"
                           DisableShadow="0" DKWType="0" weichenstellung="0" TipTxt="" TipBGCR="1" TipBGCG="1" TipBGCB="1" Progress="0" Duration="0"
                           TreeShake="0" ITRadius="0" u1="0" u2="0">
                           <%= Dreibein(2500, 1000) %>
                       </Immobile>
                       <Immobile gsbname="\Gleisobjekte\DKW.3dm" ImmoIdx="5" kollektorID="9" Key_Id="12" Smoke="0" Fire="0" Light="0" Swim="0"
                           DisableShadow="0" DKWType="1" weichenstellung="2" TipTxt="" TipBGCR="1" TipBGCG="1" TipBGCB="1" Progress="0" Duration="0">
                           <%= Dreibein(1500, 500) %>
                       </Immobile>
                   </Gebaeudesammlung>
                   <Kollektor id="9">
                       <%= Dreibein(1500, 500) %>
                       <Gleis gleisID="1" gleissystemID="1"/>
                       <Gleis gleisID="2" gleissystemID="1"/>
                   </Kollektor>
                   <Kammerasammlung>
                       <Kammera name="Bahnhof" DOF="0" Dynamic="1" FocalIdx="2" FStopIdx="1" SubDist="0" DOFSubDist="0" DOFShiftNear="0" DOFShiftFar="0" FOV="60" TakeSwitch="0">
                           <%= Dreibein(250, 300) %>
                       </Kammera>
                   </Kammerasammlung>
                   <Kamera3D>
                       <Kammera Geschwindigkeit="10" Duration="5" NextID="0" id="1" name="Mitfahrt" DOF="0" Dynamic="0" FocalIdx="2" FStopIdx="1" TakeSwitch="0"
                           SubDist="0" DOFSubDist="0" DOFShiftNear="0" DOFShiftFar="0" MarkedZOfs="0" Gyroscope="0" Select="0" Interpolate="1" FOV="60"
                           SleepB="0" SleepE="0" ITScale="1" ITSpeed="1" ITMode="0" ITTime="0" ITRepeat="0" ITColor="0" Beschreibung="Gleis 1">
                           <Gleisort gleissystemID="1" gleisID="1" parameter="500" ausrichtung="1"/>
                           <Gleisort2 gleissystemID="1" gleisID="2" parameter="0" ausrichtung="1"/>
                           <Look1 x="0" y="0" z="0"/>
                           <Dir x="1" y="0" z="0"/>
                       </Kammera>
                   </Kamera3D>
                   <Goods>
                       <Good gsbname="\Gueter\Kiste.3dm"><%= Dreibein(250, 250) %></Good>
                   </Goods>
                   <Fuhrpark>
                       <Zugverband ZugID="4" Geschwindigkeit="40" autopilot="0" sollgeschwindigkeit="40" sollgeschwindigkeit_kp="0" wirkungsdistanz="0"
                           kupplungvorn="0" kupplunghinten="0" Route="1" LastDir="1" clsid="Z" name="#Gueterzug" Hide="0" LightStat="0">
                           <Gleisort gleissystemID="1" gleisID="1" parameter="300" ausrichtung="1"/>
                           <Rollmaterial clsid="R" ausrichtung="1" bremsung="0" Flags="0" Masse="80" Reibung="0.5" maxbremsung="1" vUeberhang="1"
                               hUeberhang="1" TotalDist="0" name="Lok" typ="\Rollmaterial\Lok.3dm" LightStat="0" Hook="0" RollIdx="1" ActCabin="0"
                               ImmoIdx="0" zuStellung="0" Wartender="0">
                               <Zugmaschine leistung="1000" gang="1">
                                   <Motor leistung="1000" u1="1" u2="2" u3="3"/>
                                   <Getriebe treibradradius="50"><Gang uebersetzung="2.5"/></Getriebe>
                               </Zugmaschine>
                               <Modell><Achse Parameter="0.5" Velocity="0"/></Modell>
                           </Rollmaterial>
                       </Zugverband>
                   </Fuhrpark>
                   <Options RouteItems="2" RouteId_0="1" RouteName_0="Alle" RouteId_1="2" RouteName_1="Gueter" SoundItems="1" SndId_0="1" SndName_0="Pfiff"/>
                   <TimeTable TimeTableItems="1" VehicleId_0="4" TableId_0="1" TTName_0="Frueh" TTId_0="1" TTCount_0="1" TTTime_0_0="3725"
                       TTSignal_0_0="7" TTEffect_0_0="1" TTRoute_0_0="1"/>
                   <Settings TrainElect="1" AutoSwitch="0" ActZugId="4" Plan2DZoom="2" THotKey_A="7"/>
                   <Weather bRandom="0" bClock="1" TimeH="12" TimeM="30" iSeason="2"/>
                   <Schandlaft extX="8000" extY="6000" dichte="0.5" HorizonFile="Horizont.tga">
                       <Atlas Idx="0" TexId="3" tuB="0" tvB="0" tuE="1" tvE="1" flag="0"/>
                   </Schandlaft>
                   <EEPLua LUAS="1" LUAPath="\LUA\Demo.lua"/>
                   <AnimRoll>
                       <AnimElement gsbname="\Anim\Kran.3dm" ITRadius="5" u1="0" u2="0">
                           <Gleisort gleissystemID="1" gleisID="1" parameter="400" ausrichtung="1"/>
                       </AnimElement>
                   </AnimRoll>
               </sutrackp>
    End Function

End Module
