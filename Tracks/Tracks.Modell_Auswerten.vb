' Builds a Daten_Modell_RM description of one model file by driving a late-bound reader object:
' the file name is handed to the reader, then its query methods are polled in a timed retry loop
' until a track id other than -1 arrives. One complete pass copies flags, level-of-detail
' distances, user texture flags, sound flags and vehicle figures into the model, then collects
' named axes. Models whose path contains \SIGNALE\ take their axes from an INI file beside the
' model, plus fixed lists for certain signal names; every other model has its axes probed index by
' index through the reader. The reader must receive filename before any query, and each pass
' starts from an empty model so nothing from a failed pass carries over.
Partial Public Class Tracks


    ''' <summary>
    ''' Reads one model through the late-bound reader Woher and returns a filled Daten_Modell_RM, or
    ''' Nothing when the file exists neither at Dateiname nor under the RESOURCEN.UNP folder. The
    ''' loop below ends once a full pass completes after GetTrackId has yielded a value other than
    ''' -1, or once WarteZeit milliseconds of passes are used up; each pass starts with a new model.
    ''' </summary>
    Public Function Modell_Auswerten(ByVal Woher As Object, ByVal Dateiname As String, ByVal WarteZeit As Integer, ByVal _VonPictureScanner_Aufgerufen As Boolean)
        ' The function has no As clause, so its result is typed Object. This first instance is
        ' what gets returned when WarteZeit is negative, because the loop then exits before any
        ' pass creates a new model.
        Dim Modell As New Daten_Modell_RM
        If Not System.IO.File.Exists(Dateiname) Then
            ' The fallback uppercases the whole path before replacing, so the binary Replace
            ' matches any casing of the folder name. For example, C:\Data\Resourcen\Signale\a.3dm
            ' becomes C:\DATA\RESOURCEN.UNP\SIGNALE\A.3DM, and that uppercased path is what the
            ' reader and the INI lookup receive from here on.
            Dim DateinameKomplett As String = UCase(Dateiname)
            DateinameKomplett = Replace(DateinameKomplett, "RESOURCEN", "RESOURCEN.UNP")
            Dateiname = DateinameKomplett
            If Not System.IO.File.Exists(Dateiname) Then
                ' Callers that set _VonPictureScanner_Aufgerufen get only the Nothing result, with
                ' no message box to block them.
                If _VonPictureScanner_Aufgerufen = False Then
                    MsgBox("Entpacken Sie zunächst Ihre Resourcen im Menü Extras-Resourcen Extraktor", MsgBoxStyle.Information, "Hinweis")
                End If
                Return Nothing
            End If
        End If

        With Woher
            ' The reader is told the file first; all later queries in the loop read from whatever
            ' model this assignment loaded.
            .filename = Dateiname
            .EnableAutoRotate(0)
            ' Gewartet counts only the 200 ms sleeps, and the test uses >, so a pass still runs
            ' when Gewartet equals WarteZeit. With WarteZeit = 1000, passes start at 200, 400, …,
            ' 1200 ms, giving six passes before 1200 > 1000 ends the loop.
            Dim Gewartet As Integer = 0
            Do
                If Gewartet > WarteZeit Then Exit Do
                System.Threading.Thread.Sleep(200)
                Gewartet += 200
                ' A fresh model per pass means a pass that threw partway through leaves nothing
                ' behind in the model the next pass fills.
                Modell = New Daten_Modell_RM
                Dim TrackId As Integer = -1
                Try
                    ' The Boolean result of GetTrackId is ignored; only the value written back
                    ' into TrackId decides whether the pass goes on.
                    Dim TmpTrackId As Boolean = .GetTrackId(TrackId)
                    Modell.TrackID = TrackId
                    System.Threading.Thread.Sleep(10)
                    ' A track id of -1 skips straight to the next pass, so the model for this pass
                    ' holds only TrackID = -1.
                    If TrackId = -1 Then Continue Do
                    Dim IsCabin As Boolean = .IsCabin
                    Modell.isCabin = IsCabin
                    Dim IsSmoke As Boolean = .IsSmoke
                    Modell.isSmoke = IsSmoke
                    Dim IsDust As Boolean = .IsDust
                    Modell.isDust = IsDust
                    Dim IsFlame As Boolean = .IsFire
                    Modell.isFire = IsFlame
                    Dim IsLight As Boolean = .IsImmoLight
                    Modell.isLight = IsLight
                    Dim Beladbar, Befahrbar As Boolean
                    ' As with GetTrackId, the Boolean results of these reader calls are ignored;
                    ' only the values written back into the ByRef variables are stored.
                    Dim IsVehicleLoad As Boolean = .IsVehicleLoad(Beladbar, Befahrbar)
                    Modell.isBeladbar = Beladbar
                    Modell.isBefahrbar = Befahrbar

                    Dim Windeinfluss, Zugeinfluss As Boolean
                    Dim IsWind As Boolean = .IsWind(Windeinfluss, Zugeinfluss)
                    Modell.isWindeinfluss = Windeinfluss
                    Modell.isZugeinfluss = Zugeinfluss

                    ' Maps iLod2..iLod5 to levels 0..3. When iLod2 is 0, iLod1 becomes level 0. A
                    ' level equal to the one before it, or a level 1 or 2 of 0, is cleared together
                    ' with all later levels. Each remaining change adds one to AnzahlLod, which
                    ' ranges from 0 to 3. Example: iLod1=1000, iLod2=400, iLod3=300, iLod4=200,
                    ' iLod5=50 gives levels 400/300/200/50, AnzahlLod 3 and Lod4 =
                    ' 1000-400-300-200-50 = 50.
                    Dim iLodNr, iLod1, iLod2, iLod3, iLod4, iLod5 As Integer, AnzahlLod As Integer
                    Dim suite As Daten_LOD
                    ' iLodNr receives a value but takes no part in the level mapping below.
                    Dim GetLODInfo As Boolean = .GetLODInfo(iLodNr, iLod1, iLod2, iLod3, iLod4, iLod5)
                    Dim iLod0a, iLod1a, iLod2a, iLod3a, iLod4a As Integer
                    iLod0a = iLod2
                    iLod1a = iLod3
                    iLod2a = iLod4
                    iLod3a = iLod5
                    iLod4a = 0
                    AnzahlLod = 0
                    Dim iLod0Level As Boolean = False
                    Dim iLod1Level As Boolean = False
                    Dim iLod2Level As Boolean = False
                    Dim iLod3Level As Boolean = False
                    Dim iLod4Level As Boolean = False
                    ' Worked case for a zero iLod2: iLod1=500, iLod2=0, iLod3=0 gives Lod0=500,
                    ' the first two tests fail and clear everything, and the third compares 0 with
                    ' 0, so AnzahlLod stays 0 and Lod1 to Lod4 are 0.
                    If iLod2 = 0 Then
                        iLod0a = iLod1
                        iLod0Level = True
                    End If
                    If iLod0a <> iLod1a And iLod1a <> 0 Then
                        AnzahlLod = AnzahlLod + 1
                    Else
                        iLod1a = 0 : iLod2a = 0 : iLod3a = 0
                    End If
                    If iLod1a <> iLod2a And iLod2a <> 0 Then
                        AnzahlLod = AnzahlLod + 1
                    Else
                        iLod2a = 0 : iLod3a = 0
                    End If
                    ' This last test has no zero check, so a zero iLod5 after a nonzero iLod4
                    ' still counts. With iLod1=1000, iLod2=400, iLod3=300, iLod4=200 and iLod5=0,
                    ' AnzahlLod is 3 and Lod4 is 1000-400-300-200-0 = 100. Lod4 is only filled
                    ' when this test passes.
                    If iLod2a <> iLod3a Then
                        AnzahlLod = AnzahlLod + 1
                        iLod4a = (iLod1 - iLod0a - iLod1a - iLod2a - iLod3a)
                    Else
                        iLod3a = 0
                    End If
                    suite = New Daten_LOD
                    With suite
                        .AnzahlLod = AnzahlLod
                        .Lod0 = iLod0a
                        .Lod1 = iLod1a
                        .Lod2 = iLod2a
                        .Lod3 = iLod3a
                        .Lod4 = iLod4a
                    End With
                    ' Because Modell is new on every pass, Lod, Sound and Leistung each hold
                    ' exactly one entry in the model a completed pass returns.
                    Modell.Lod.Add(suite)

                    Dim _Boolean4, _Boolean5, _Boolean6 As Boolean
                    ' The three texture flags are appended in the order the reader returns them,
                    ' so consumers must read UserTexture by position 0, 1 and 2.
                    Dim GetUserTextureInfo As Boolean = .GetUserTextureInfo(_Boolean4, _Boolean5, _Boolean6)
                    Modell.UserTexture.Add(_Boolean4)
                    Modell.UserTexture.Add(_Boolean5)
                    Modell.UserTexture.Add(_Boolean6)

                    Dim AxisSnd, VehicleSnd, DebrisSnd, WaterSnd As Boolean
                    Dim _IsSound As Boolean = .IsSound(AxisSnd, VehicleSnd, DebrisSnd, WaterSnd)
                    Dim sound As Daten_Sound
                    sound = New Daten_Sound
                    With sound
                        .AxisSnd = AxisSnd
                        .VehicleSnd = VehicleSnd
                        .DebrisSnd = DebrisSnd
                        .WaterSnd = WaterSnd
                    End With
                    Modell.Sound.Add(sound)

                    Dim fWeight, fMaxBreaks, fBreaks, fFrontBumper, fBackBumper As Single
                    Dim suiteLeistung As Daten_Leistung

                    Dim GetVehicleInfo As Boolean = .GetVehicleInfo(fWeight, fMaxBreaks, fBreaks, fFrontBumper, fBackBumper)
                    Dim fPower, fRatioU1, fRatioU2, fRatioU3 As Single
                    Dim iSkid As Integer
                    Dim GetVehicleEngineInfo As Boolean = .GetVehicleEngineInfo(fPower, fRatioU1, fRatioU2, fRatioU3, iSkid)
                    ' GetMaxSpeed is read as a property value rather than through a ByRef argument
                    ' like the other vehicle figures.
                    Dim fMaxSpeed As Single = .GetMaxSpeed
                    Dim iGearCnt As Integer, fWheelRadius, fGear1, fGear2, fGear3, fGear4, fGear5, fGear6, fGear7, fGear8, fGear9, fGear10 As Single
                    Dim GetVehicleTransmissionInfo As Boolean = .GetVehicleTransmissionInfo(iGearCnt, fWheelRadius, fGear1, fGear2, fGear3, fGear4, fGear5, fGear6, fGear7, fGear8, fGear9, fGear10)
                    suiteLeistung = New Daten_Leistung
                    With suiteLeistung
                        .fWeight = fWeight
                        .fMaxBreaks = fMaxBreaks
                        .fMaxSpeed = fMaxSpeed
                        .fBreaks = fBreaks
                        .fFrontBumper = fFrontBumper
                        .fBackBumper = fBackBumper
                        .fPower = fPower
                        .fRatioU1 = fRatioU1
                        .fRatioU2 = fRatioU2
                        .fRatioU3 = fRatioU3
                        .iSkid = iSkid
                        .iGearCnt = iGearCnt
                        .fWheelRadius = fWheelRadius
                        .fGear1 = fGear1
                        .fGear2 = fGear2
                        .fGear3 = fGear3
                        .fGear4 = fGear4
                        .fGear5 = fGear5
                        .fGear6 = fGear6
                        .fGear7 = fGear7
                        .fGear8 = fGear8
                        .fGear9 = fGear9
                        .fGear10 = fGear10
                    End With
                    Modell.Leistung.Add(suiteLeistung)

                    ' The path is uppercased again here, so the test works whether or not the
                    ' RESOURCEN.UNP fallback already changed the name.
                    Dim FileNameUCase As String = UCase(Dateiname)
                    If FileNameUCase.Contains("\SIGNALE\") Then
                        ' The reader call returns the number of characters it copied into the
                        ' 1024-space buffer, and Left keeps just that many. With Nothing as the
                        ' default, a missing key yields a count of 0 and an empty name.
                        Dim icBuffer As String = New String(" "c, 1024), I As Integer = 0
                        Dim leftBuffer, SignalName, DateinameIni As String, iAchsenNummer As Integer
                        ' The INI file is expected beside the model with the same base name, for
                        ' example …\SIGNALE\A.3DM reads …\SIGNALE\A.INI.
                        DateinameIni = Replace(UCase(Dateiname), ".3DM", ".INI")
                        iAchsenNummer = 1
                        I = GetPrivateProfileString("FileInfo", "Name_GER", Nothing, icBuffer, icBuffer.Length, DateinameIni)
                        leftBuffer = Left(icBuffer, I)
                        SignalName = leftBuffer
                        ' Fixed axis lists for these signal names are added before the INI scan,
                        ' numbered from 1 in list order. The scan below still starts its own
                        ' numbering at 1, independently of these entries.
                        If SignalName = "Ampel 3 (mehrbegriffig)" Or SignalName = "Ampel 4 (mehrbegriffig)" Then
                            Dim Achse As New Daten_Achsen
                            Achse.AchsenName = "Fahrt"
                            Achse.AchsenNummer = 1
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Halt"
                            Achse.AchsenNummer = 2
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Halt"
                            Achse.AchsenNummer = 3
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Max. Geschwingigkeit 50 km/h"
                            Achse.AchsenNummer = 4
                            Modell.Achsen.Add(Achse)
                        End If
                        If SignalName = "Tools_LW1_Gleisssignal" Or SignalName = "Tools_LW1_Schalter" Or SignalName = "Tools_LW1_Stabsignal" Or SignalName = "Tools_LW1_Stabsignal_bl_ws" Then
                            Dim Achse As New Daten_Achsen
                            Achse.AchsenName = "Halt"
                            Achse.AchsenNummer = 1
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt"
                            Achse.AchsenNummer = 2
                            Modell.Achsen.Add(Achse)
                        End If
                        If SignalName = "Tools_LW1_Stabanzeige" Then
                            Dim Achse As New Daten_Achsen
                            Achse.AchsenName = "Fahrt 1"
                            Achse.AchsenNummer = 1
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt 2"
                            Achse.AchsenNummer = 2
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt 3"
                            Achse.AchsenNummer = 3
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt 4"
                            Achse.AchsenNummer = 4
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt 5"
                            Achse.AchsenNummer = 5
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Fahrt 6"
                            Achse.AchsenNummer = 6
                            Modell.Achsen.Add(Achse)
                        End If
                        ' Keys Pos00 to Pos99 and then Pos100 are probed. Each non-empty name
                        ' takes the next number, so gaps in the keys leave no gaps in numbering:
                        ' with Pos01="A" and Pos05="B" only, A gets 1 and B gets 2.
                        For iPos As Integer = 0 To 100
                            Dim suiteAchse As New Daten_Achsen
                            Dim iString As String = Format(iPos, "00")
                            Dim SearchString As String = "Pos" + iString + "_Fn_Name_GER"
                            I = GetPrivateProfileString("Model_SignalFunc", SearchString, Nothing, icBuffer, icBuffer.Length, DateinameIni)
                            leftBuffer = Left(icBuffer, I)
                            Dim FunctionName As String = leftBuffer
                            If Not FunctionName = "" Then
                                suiteAchse.AchsenName = FunctionName
                                suiteAchse.AchsenNummer = iAchsenNummer
                                iAchsenNummer = iAchsenNummer + 1
                                Modell.Achsen.Add(suiteAchse)
                            End If
                        Next
                        ' Fahrt and Halt are only supplied when neither the fixed lists nor the
                        ' INI scan added any axis.
                        If Modell.Achsen.Count = 0 Then
                            Dim Achse As New Daten_Achsen
                            Achse.AchsenName = "Fahrt"
                            Achse.AchsenNummer = 1
                            Modell.Achsen.Add(Achse)

                            Achse = New Daten_Achsen
                            Achse.AchsenName = "Halt"
                            Achse.AchsenNummer = 2
                            Modell.Achsen.Add(Achse)
                        End If
                    Else
                        ' An exception during the axis scan is swallowed here, so the axes
                        ' gathered so far are kept and the pass still reaches Exit Do and counts
                        ' as complete.
                        Try
                            ' Indices 0 to 550 are probed. The two 20 ms sleeps alone make this
                            ' about 551 × 40 = 22040 ms for every non-signal model.
                            For ir As Integer = 0 To 550
                                Dim suiteAchse As New Daten_Achsen
                                ' Both name buffers start as 116 '#' characters. After the call, a
                                ' leading NUL means no name was written, and the remaining '#'
                                ' filler is stripped from real names.
                                Dim AchsenNameB As String = New String("#"c, 116)
                                Dim iAxisName As String = New String("#"c, 116)
                                ' iAxisId starts at the index but may be rewritten by
                                ' GetEEPAxisInfo. The rewritten id is then used for GetAxisInfo
                                ' and stored as the axis number.
                                Dim iAxisId As Integer = ir
                                Dim _GetEEPAxisInfo As Boolean = .GetEEPAxisInfo(ir, AchsenNameB, iAxisId)
                                Dim fAxisValMax, fAxisValMin As Single
                                System.Threading.Thread.Sleep(20)
                                Dim _GetAxisInfo As Boolean = .GetAxisInfo(iAxisId, iAxisName, fAxisValMin, fAxisValMax)
                                System.Threading.Thread.Sleep(20)
                                Dim IsAxisNameSet As Boolean = False
                                If Not AchsenNameB.StartsWith(vbNullChar, StringComparison.Ordinal) Then
                                    ' Example: a returned buffer "Tür" + NUL + "###…" first loses
                                    ' the NUL# pair, then the other '#', leaving "Tür". Any '#'
                                    ' inside a real name is removed too. Names taken on this path
                                    ' are added without a duplicate check.
                                    AchsenNameB = AchsenNameB.Replace(vbNullChar & "#", "")
                                    AchsenNameB = AchsenNameB.Replace("#", "")
                                    suiteAchse.AchsenNummer = iAxisId
                                    suiteAchse.AchsenName = Replace(AchsenNameB, vbNullChar, "")
                                    suiteAchse.fMax = fAxisValMax
                                    suiteAchse.FMin = fAxisValMin
                                    Modell.Achsen.Add(suiteAchse)
                                    IsAxisNameSet = True
                                End If
                                If IsAxisNameSet = False Then
                                    ' The fallback queries GetAxisInfo by the loop index ir, not
                                    ' by iAxisId, and that index becomes the axis number.
                                    Dim _GetAxisInfoB As Boolean = .GetAxisInfo(ir, iAxisName, fAxisValMin, fAxisValMax)
                                    Dim Pruefung_IST_Ok As Boolean = False
                                    ' Names that are empty (leading NUL) or begin with "_" or
                                    ' "Basis" are skipped entirely for this index.
                                    If Not iAxisName.StartsWith(vbNullChar, StringComparison.Ordinal) And Not iAxisName.StartsWith("_") And Not iAxisName.StartsWith("Basis") Then
                                        Pruefung_IST_Ok = True
                                    End If
                                    If Pruefung_IST_Ok = True Then
                                        iAxisName = iAxisName.Replace(vbNullChar & "#", "")
                                        iAxisName = iAxisName.Replace("#", "")
                                        suiteAchse.AchsenNummer = ir
                                        ' Characters are copied one at a time up to the first NUL,
                                        ' so anything after a terminator in the buffer is dropped.
                                        Dim ll As Integer = iAxisName.Length, neuString As String = ""
                                        For l As Integer = 1 To ll
                                            Dim SmallString As String = Mid(iAxisName, l, 1)
                                            Dim AscInteger As Integer = Asc(SmallString)
                                            If AscInteger = 0 Then
                                                Exit For
                                            End If
                                            neuString = neuString & SmallString
                                        Next
                                        suiteAchse.AchsenName = neuString
                                        suiteAchse.fMax = fAxisValMax
                                        suiteAchse.FMin = fAxisValMin

                                        Dim AxisExist As Boolean = False
                                        ' The duplicate test compares against neuString, the
                                        ' name as it is stored.
                                        For i As Integer = 0 To Modell.Achsen.Count - 1
                                            Dim VorhandenerName As String = Modell.Achsen(i).AchsenName
                                            If VorhandenerName = neuString Then AxisExist = True
                                        Next

                                        ' The duplicate test also covers names added earlier by
                                        ' the GetEEPAxisInfo path, so an axis found by both routes
                                        ' appears once.
                                        If AxisExist = False Then Modell.Achsen.Add(suiteAchse)
                                    End If
                                End If
                            Next
                        Catch ex2 As Exception
                        End Try
                    End If
                    ' Leaving here is the only way the loop ends with a fully read model. Every
                    ' other exit happens through the time limit.
                    Exit Do
                Catch ex As Exception
                    ' Any exception from the late-bound calls, such as a reader that is not ready,
                    ' starts a new pass after 20 ms. That 20 ms is not added to Gewartet.
                    System.Threading.Thread.Sleep(20)
                    Continue Do
                End Try
            Loop
        End With
        ' After a timeout this is the last pass's model, which may carry TrackID = -1 or fields
        ' filled before an exception, not Nothing.
        Return Modell
    End Function


End Class
