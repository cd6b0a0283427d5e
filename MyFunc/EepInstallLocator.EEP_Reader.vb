' Reads a 3D model's properties through a late-bound viewer object and collects them into a
' Daten_Modell, and separately checks whether a numbered EEP process is running. Modell_Auswerten
' sets the file name on the passed object, waits, and polls until a track id appears. It then
' queries feature flags, LOD sizes, user textures, sounds, vehicle performance and up to 51 axes,
' adding each result to one of the Daten_Modell lists. Because Woher is typed Object, every member
' call is resolved at runtime, and values come back through ByRef arguments. The small Daten_
' classes below are the parts of that result tree.
Partial Public Class EepInstallLocator

#Region "EEP Reader"
    ''' <summary>
    ''' Has no As clause, so it returns Object and callers must cast to Daten_Modell; it blocks the
    ''' calling thread for WarteZeit plus 100 milliseconds.
    ''' </summary>
    Public Function Modell_Auswerten(Woher As Object, Dateiname As String, WarteZeit As Integer)
        Dim Daten As New Daten_Modell
        Dim bModellgefunden As Boolean

        Dim bSound_Axis As Boolean
        Dim bSound_Vehicle As Boolean
        Dim bSound_Debris As Boolean
        Dim bSound_Water As Boolean

        Dim DatenLeistung As Daten_Leistung

        Dim bCabine As Boolean
        Dim bRauch As Boolean
        Dim bStaub As Boolean
        Dim bFeuer As Boolean

        Dim bLadebar As Boolean
        Dim bFahrbar As Boolean
        Dim bLichter As Boolean

        Dim bWind As Boolean
        Dim bZug As Boolean

        Dim bUserTexture1 As Boolean
        Dim bUserTexture2 As Boolean
        Dim bUserTexture3 As Boolean


        Dim fVehicle_fWeight As Single
        Dim fVehicle_fMaxBreaks As Single
        Dim fVehicle_fBreaks As Single
        Dim fVehicle_fFrontBumper As Single
        Dim fVehicle_fBackBumper As Single

        Dim fVehicleEngine_fPower As Single
        Dim fVehicleEngine_fRatioU1 As Single
        Dim fVehicleEngine_fRatioU2 As Single
        Dim fVehicleEngine_fRatioU3 As Single
        Dim iSkid As Integer


        Dim fTrans_iStops As Integer
        Dim fTrans_fMaxSpeed As Single
        Dim fTrans_fGear1 As Single
        Dim fTrans_fGear2 As Single
        Dim fTrans_fGear3 As Single
        Dim fTrans_fGear4 As Single
        Dim fTrans_fGear5 As Single
        Dim fTrans_fGear6 As Single
        Dim fTrans_fGear7 As Single
        Dim fTrans_fGear8 As Single
        Dim fTrans_fGear9 As Single
        Dim fTrans_fGear10 As Single

        Dim LODA As Integer
        Dim LODE As Integer
        Dim LODI As Integer
        Dim LODO As Integer
        Dim LODX As Integer

        Dim LODSumme As Integer

        Dim LOD_A1 As Integer
        Dim LOD_A2 As Integer
        Dim LOD_A3 As Integer
        Dim LOD_A4 As Integer
        Dim LOD_A5 As Integer
        Dim LOD_A6 As Integer
        Dim iTrackID As Integer
        Dim iAxisCount As Integer
        Dim rAxisMin As Single
        Dim rAxisMax As Single


        ' The file name and auto-rotate setting are applied before the wait, so every later query
        ' runs against the newly set file.
        Woher.filename = Dateiname
        Woher.EnableAutoRotate(0)

        Threading.Thread.Sleep(WarteZeit)
        iTrackID = -1
        ' The loop has no timeout and ends only once GetTrackId writes a value of zero or more
        ' into iTrackID.
        Do Until iTrackID > -1
            bModellgefunden = Woher.GetTrackId(iTrackID)
            ' A zero id is replaced by GetModelInfo / 2. The division is floating point and is
            ' converted to Integer with banker's rounding, so 5 gives 2 and 7 gives 4.
            If iTrackID = 0 Then
                iTrackID = Woher.GetModelInfo / 2
                Daten.TrackID = iTrackID
            Else
                Daten.TrackID = iTrackID
            End If
        Loop

        Threading.Thread.Sleep(100)

        bCabine = Woher.IsCabin
        Daten.isCabin = bCabine
        bRauch = Woher.IsSmoke
        Daten.isSmoke = bRauch
        bStaub = Woher.IsDust
        Daten.isDust = bStaub
        bFeuer = Woher.IsFire
        Daten.isFire = bFeuer
        bLichter = Woher.IsImmoLight
        Daten.isLight = bLichter


        bModellgefunden = Woher.IsVehicleLoad(bLadebar, bFahrbar)
        Daten.isBeladbar = bLadebar
        Daten.isBefahrbar = bFahrbar

        bModellgefunden = Woher.IsWind(bWind, bZug)
        Daten.isWindeinfluss = bWind
        Daten.isZugeinfluss = bZug


        ' GetLODInfo fills six counts. Only the second through sixth are used below, as a total
        ' plus four per-level sizes.
        bModellgefunden = Woher.GetLODInfo(LOD_A1, LOD_A2, LOD_A3, LOD_A4, LOD_A5, LOD_A6)
        LODA = LOD_A3
        LODE = LOD_A4
        LODI = LOD_A5
        LODO = LOD_A6
        LODX = 0

        LODSumme = 0
        ' Each level counts only if it is non-zero and differs from the level before it. The first
        ' failure zeroes that level and all later ones, so AnzahlLod ends between 0 and 3.
        If LOD_A3 = 0 Then LODA = LOD_A2
        If LODA <> LODE And LODE <> 0 Then
            LODSumme += 1
        Else
            LODE = 0
            LODI = 0
            LODO = 0
        End If
        If LODE <> LODI And LODI <> 0 Then
            LODSumme += 1
        Else
            LODI = 0
            LODO = 0
        End If

        ' Example: A2=1000, A3=400, A4=300, A5=200, A6=0. Here LODI 200 differs from LODO 0, so
        ' the count becomes 3 and LODX = 1000-400-300-200-0 = 100. If LODI and LODO are both zero,
        ' nothing is counted and LODX stays 0.
        If LODI <> LODO Then
            LODSumme += 1
            LODX = LOD_A2 - LODA - LODE - LODI - LODO
        Else
            LODO = 0
        End If

        Daten.Lod.Add(New Daten_LOD With {.AnzahlLod = LODSumme, .Lod0 = LODA, .Lod1 = LODE, .Lod2 = LODI, .Lod3 = LODO, .Lod4 = LODX})


        ' Exactly three flags are added in every call, so UserTexture indexes 0 to 2 match the
        ' three out values in order.
        bModellgefunden = Woher.GetUserTextureInfo(bUserTexture1, bUserTexture2, bUserTexture3)
        Daten.UserTexture.Add(bUserTexture1)
        Daten.UserTexture.Add(bUserTexture2)
        Daten.UserTexture.Add(bUserTexture3)

        bModellgefunden = Woher.IsSound(bSound_Axis, bSound_Vehicle, bSound_Debris, bSound_Water)
        Dim DatenSound As New Daten_Sound
        DatenSound.AxisSnd = bSound_Axis
        DatenSound.VehicleSnd = bSound_Vehicle
        DatenSound.DebrisSnd = bSound_Debris
        DatenSound.WaterSnd = bSound_Water
        Daten.Sound.Add(DatenSound)

        ' The Boolean results of these calls are overwritten without being checked. The ByRef out
        ' values are used as they are written.
        bModellgefunden = Woher.GetVehicleInfo(fVehicle_fWeight, fVehicle_fMaxBreaks, fVehicle_fBreaks, fVehicle_fFrontBumper, fVehicle_fBackBumper)
        bModellgefunden = Woher.GetVehicleEngineInfo(fVehicleEngine_fPower, fVehicleEngine_fRatioU1, fVehicleEngine_fRatioU2, fVehicleEngine_fRatioU3, iSkid)
        Dim fVehicle_fMaxSpeed As Single
        fVehicle_fMaxSpeed = Woher.GetMaxSpeed
        bModellgefunden = Woher.GetVehicleTransmissionInfo(fTrans_iStops, fTrans_fMaxSpeed, fTrans_fGear1, fTrans_fGear2, fTrans_fGear3, fTrans_fGear4, fTrans_fGear5, fTrans_fGear6, fTrans_fGear7, fTrans_fGear8, fTrans_fGear9, fTrans_fGear10)

        DatenLeistung = New Daten_Leistung
        DatenLeistung.fWeight = fVehicle_fWeight
        DatenLeistung.fMaxBreaks = fVehicle_fMaxBreaks
        DatenLeistung.fMaxSpeed = fVehicle_fMaxSpeed
        DatenLeistung.fBreaks = fVehicle_fBreaks
        DatenLeistung.fFrontBumper = fVehicle_fFrontBumper
        DatenLeistung.fBackBumper = fVehicle_fBackBumper
        DatenLeistung.fPower = fVehicleEngine_fPower
        DatenLeistung.fRatioU1 = fVehicleEngine_fRatioU1
        DatenLeistung.fRatioU2 = fVehicleEngine_fRatioU2
        DatenLeistung.fRatioU3 = fVehicleEngine_fRatioU3
        DatenLeistung.iSkid = iSkid
        DatenLeistung.iGearCnt = fTrans_iStops
        ' fWheelRadius takes the second out value of GetVehicleTransmissionInfo, and iGearCnt
        ' takes the first. fMaxSpeed comes from the separate GetMaxSpeed call.
        DatenLeistung.fWheelRadius = fTrans_fMaxSpeed
        DatenLeistung.fGear1 = fTrans_fGear1
        DatenLeistung.fGear2 = fTrans_fGear2
        DatenLeistung.fGear3 = fTrans_fGear3
        DatenLeistung.fGear4 = fTrans_fGear4
        DatenLeistung.fGear5 = fTrans_fGear5
        DatenLeistung.fGear6 = fTrans_fGear6
        DatenLeistung.fGear7 = fTrans_fGear7
        DatenLeistung.fGear8 = fTrans_fGear8
        DatenLeistung.fGear9 = fTrans_fGear9
        DatenLeistung.fGear10 = fTrans_fGear10
        Daten.Leistung.Add(DatenLeistung)


        ' Probes at most 51 axis indices, 0 through 50, and stops at the first empty name.
        For iAxisCount = 0 To 50

            Dim DatenAchsen As New Daten_Achsen
            ' Fresh buffers of 116 '#' characters are made on each pass, so a shorter name never
            ' keeps text left over from an earlier axis.
            Dim Namen As New String("#"c, 116)
            Dim NamenP As New String("#"c, 116)
            Dim NullP As Integer = 0

            bModellgefunden = Woher.GetEEPAxisInfo(iAxisCount, Namen, NullP)
            ' The number returned by GetEEPAxisInfo, not the loop index, selects the axis for the
            ' min and max lookup. This call runs before the empty-name check.
            bModellgefunden = Woher.GetAxisInfo(NullP, NamenP, rAxisMin, rAxisMax)


            ' A name that begins with a null character marks the end of the axis list.
            If Namen.StartsWith(vbNullChar, StringComparison.Ordinal) = True Then
                Exit For
            End If

            ' Removes null-plus-'#' pairs and then every remaining '#'. For example, "Rad"
            ' followed by a null and 112 '#' becomes "Rad". A '#' inside a real name would also be
            ' removed.
            Namen = Namen.Replace(vbNullChar & "#", "")
            Namen = Namen.Replace("#", "")
            DatenAchsen.AchsenNummer = NullP
            DatenAchsen.AchsenName = Namen
            DatenAchsen.fMax = rAxisMax
            DatenAchsen.FMin = rAxisMin
            Daten.Achsen.Add(DatenAchsen)
        Next


        Return Daten
    End Function

    ''' <summary>
    ''' Returns True when any running process name, in upper case, matches one of four names built
    ''' from the version number.
    ''' </summary>
    Public Function IstEEPgestartet(_EEPVersion As Integer) As Boolean
        Dim bEEPgefunden As Boolean = False

        Dim alleEEPs As System.Diagnostics.Process() = _
    Diagnostics.Process.GetProcesses
        ' Version 100 is looked up as "EEP10", so the names checked are EEP10, EEP10_DEV, EEP10X64
        ' and EEP10DEV_X64.
        If _EEPVersion = 100 Then _EEPVersion = 10
        ' A process that ended after GetProcesses has no name under Mono and is skipped.
        For Each sEEPs As System.Diagnostics.Process In alleEEPs
            Try
                If UCase(sEEPs.ProcessName) = "EEP" & _EEPVersion _
            Or UCase(sEEPs.ProcessName) = "EEP" & _EEPVersion & "_DEV" _
            Or UCase(sEEPs.ProcessName) = "EEP" & _EEPVersion & "X64" _
            Or UCase(sEEPs.ProcessName) = "EEP" & _EEPVersion & "DEV_X64" Then
                    bEEPgefunden = True
                    Exit For
                End If
            Catch ex As InvalidOperationException
            End Try
        Next
        Return bEEPgefunden
    End Function
#End Region


#Region "Struct"


    ''' <summary>
    ''' A value type, so copies do not share fields. D_ScanPath, D_Types and D_Icons have no As
    ''' clause and are therefore Object.
    ''' </summary>
    Public Structure Datensatz
        Public A_INI_Name As String
        Public A_INF_Name As String
        Public A_INI_Path As String
        Public A_INF_Path As String
        Public A_Gespeichert As Boolean
        Public A_Loeschen As Boolean
        Public A_Speichern As Boolean
        Public H_Kompletter_Name As String
        Public H_Name As String
        Public H_ID As Integer
        Public H_Name_GER As String
        Public H_IconID As Integer
        Public D_Kompletter_Name As String
        Public D_Name As String
        Public D_ID As Integer
        Public D_Name_GER As String
        Public D_FilterSection As String
        Public D_ScanPath
        Public D_Types
        Public D_Icons

    End Structure

#End Region

End Class

    ''' <summary>
    ''' Every list is created with the instance, so none is Nothing. Modell_Auswerten adds one Lod,
    ''' three UserTexture, one Sound, one Leistung and zero to 51 Achsen entries.
    ''' </summary>
    Public Class Daten_Modell
        Public isCabin As Boolean
        Public isSmoke As Boolean
        Public isDust As Boolean
        Public isFire As Boolean
        Public isLight As Boolean
        Public isBefahrbar As Boolean
        Public isBeladbar As Boolean
        Public isWindeinfluss As Boolean
        Public isZugeinfluss As Boolean
        Public Lod As New List(Of Daten_LOD)
        Public TrackID As Integer
        Public UserTexture As New List(Of Boolean)
        Public Sound As New List(Of Daten_Sound)
        Public Leistung As New List(Of Daten_Leistung)
        Public Achsen As New List(Of Daten_Achsen)

    End Class


    ''' <summary>
    ''' Filled in one step from the vehicle, engine and transmission queries. The ten gear slots are
    ''' always copied, whatever iGearCnt says.
    ''' </summary>
    Public Class Daten_Leistung
        Public fWeight As Single
        Public fMaxBreaks As Single
        Public fBreaks As Single
        Public fFrontBumper As Single
        Public fBackBumper As Single
        Public fPower As Single
        Public fRatioU1 As Single
        Public fRatioU2 As Single
        Public fRatioU3 As Single
        Public fMaxSpeed As Single
        Public fWheelRadius As Single
        Public fGear1 As Single
        Public fGear2 As Single
        Public fGear3 As Single
        Public fGear4 As Single
        Public fGear5 As Single
        Public fGear6 As Single
        Public fGear7 As Single
        Public fGear8 As Single
        Public fGear9 As Single
        Public fGear10 As Single
        Public iSkid As Integer
        Public iGearCnt As Integer
    End Class

    ''' <summary>
    ''' AchsenNummer is the number reported by GetEEPAxisInfo. fMax and FMin come from GetAxisInfo
    ''' for that number.
    ''' </summary>
    Public Class Daten_Achsen
        Public AchsenNummer As Integer
        Public AchsenName As String
        Public fMax As Single
        Public FMin As Single
    End Class

    ''' <summary>
    ''' Holds the four flags written by IsSound, in the order of its arguments.
    ''' </summary>
    Public Class Daten_Sound
        Public AxisSnd As Boolean
        Public VehicleSnd As Boolean
        Public DebrisSnd As Boolean
        Public WaterSnd As Boolean
    End Class

    ''' <summary>
    ''' Lod0 to Lod3 are the kept level sizes, with levels after the first repeat or zero set to 0.
    ''' Lod4 is the rest of the total, and AnzahlLod is the count of levels kept.
    ''' </summary>
    Public Class Daten_LOD
        Public AnzahlLod As Integer
        Public Lod0 As Integer
        Public Lod1 As Integer
        Public Lod2 As Integer
        Public Lod3 As Integer
        Public Lod4 As Integer
    End Class

    ''' <summary>
    ''' Holds strings only. Nothing in Modell_Auswerten or IstEEPgestartet reads or writes it.
    ''' </summary>
    Public Class Daten_HomeNos
        Public AppPath As String
        Public Directory As String
        Public Init As String
        Public Modelle As String
        Public Parallels As String
        Public PathBG As String
        Public PathKONL As String
        Public PathKONS As String
        Public PathMOD2 As String
        Public PathMODL As String
        Public PathMODS As String
        Public PathMOVL As String
        Public PathMOVS As String
    End Class
