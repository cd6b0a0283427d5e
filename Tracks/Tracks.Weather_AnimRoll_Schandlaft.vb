' Reads a track's settings from an XElement into new data objects: weather, one animated rolling
' element, the landscape with its atlas entries, Lua settings, and the route item count. Each
' reader takes attributes from a named child element and returns a fresh object, so the methods
' share no state and can be called in any order. AnimRoll_Lesen also needs the caller's list of
' track splines. It looks up the spline its element sits on and computes three points on it.
Partial Public Class Tracks

    ''' <summary>
    ''' Every value is an attribute of the first "Weather" child, converted to the field's type on
    ''' assignment. Attribute names are matched exactly, so SkyColor1 to SkyColor8 in the XML feed
    ''' the Skycolor1 to Skycolor8 fields.
    ''' </summary>
    Function Weather_Lesen(ByVal XE As XElement)
        Dim W As New Daten_Weather
        W.bRandom = XE.Elements("Weather").@bRandom
        W.bClock = XE.Elements("Weather").@bClock
        W.bDay = XE.Elements("Weather").@bDay
        W.bNight = XE.Elements("Weather").@bNight
        W.bRain = XE.Elements("Weather").@bRain
        W.bWind = XE.Elements("Weather").@bWind
        W.bSnow = XE.Elements("Weather").@bSnow
        W.bSun = XE.Elements("Weather").@bSun
        W.bMoon = XE.Elements("Weather").@bMoon
        W.bClouds = XE.Elements("Weather").@bClouds
        W.iRain = XE.Elements("Weather").@iRain
        W.iExtFog = XE.Elements("Weather").@iExtFog
        W.iWind = XE.Elements("Weather").@iWind
        W.iSnow = XE.Elements("Weather").@iSnow
        W.iSunMoonOrientation = XE.Elements("Weather").@iSunMoonOrientation
        W.iCloudsMlt = XE.Elements("Weather").@iCloudsMlt
        W.iSeason = XE.Elements("Weather").@iSeason
        W.iTimeSun = XE.Elements("Weather").@iTimeSun
        W.iTimeMoon = XE.Elements("Weather").@iTimeMoon
        W.iTimeRandom = XE.Elements("Weather").@iTimeRandom
        W.TimeH = XE.Elements("Weather").@TimeH
        W.TimeM = XE.Elements("Weather").@TimeM
        W.TimeS = XE.Elements("Weather").@TimeS
        W.TimeInSec = XE.Elements("Weather").@TimeInSec
        W.TimeStep = XE.Elements("Weather").@TimeStep
        W.DirLight = XE.Elements("Weather").@DirLight
        W.Skycolor1 = XE.Elements("Weather").@SkyColor1
        W.Skycolor2 = XE.Elements("Weather").@SkyColor2
        W.Skycolor3 = XE.Elements("Weather").@SkyColor3
        W.Skycolor4 = XE.Elements("Weather").@SkyColor4
        W.Skycolor5 = XE.Elements("Weather").@SkyColor5
        W.Skycolor6 = XE.Elements("Weather").@SkyColor6
        W.Skycolor7 = XE.Elements("Weather").@SkyColor7
        W.Skycolor8 = XE.Elements("Weather").@SkyColor8
        W.BloomStart = XE.Elements("Weather").@BloomStart
        W.BloomPower = XE.Elements("Weather").@BloomPower
        W.EEP6FOV = XE.Elements("Weather").@EEP6FOV
        W.AFSANL = XE.Elements("Weather").@AFSANL
        W.TS1 = XE.Elements("Weather").@TS1
        W.TS2 = XE.Elements("Weather").@TS2
        W.TS3 = XE.Elements("Weather").@TS3
        W.TS4 = XE.Elements("Weather").@TS4
        W.TerrainLOD = XE.Elements("Weather").@TerrainLOD
        W.TerrainNoise = XE.Elements("Weather").@TerrainNoise
        W.LeftSideTraffic = XE.Elements("Weather").@LeftSideTraffic
        Return W
    End Function

    Function AnimRoll_Lesen(ByVal _XE As XElement, _Index_1 As Integer, _Rot As Integer, _Gruen As Integer, _Blau As Integer, _Splines As List(Of Daten_Gleis))
        Dim AR As New Daten_AnimRoll
        Dim Rx, Ry, Rdx, Rdy, Rk As Single
        Dim parameter1 As Single
        Dim singleWert As Single
        Dim Winkel As Single
        Dim WinkelBogen As Single
        Dim Radius As Single
        Dim zweiRxSin As Single
        Dim Komma As Char
        Dim PX As Single
        Dim PY As Single
        ' Finds the current culture's decimal separator by formatting 0 as "0.0" and taking the
        ' character at index 1. That gives "," under a German culture and "." under an English
        ' one.
        Komma = String.Format("{0:0.0}", 0)(1)

        AR.Rot = _Rot
        AR.Gruen = _Gruen
        AR.Blau = _Blau
        AR.Markiert = False
        AR.Gespeichert = True
        AR.Anzeigen = True
        ' _Index_1 picks the AnimElement by its zero-based position among the AnimRoll's children.
        AR.gsbname = _XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).@gsbname
        AR.ITRadius = _XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).@ITRadius
        ' The XML holds numbers with "." as separator, so the separator is swapped for Komma to
        ' fit the current culture's number format; parameter gets the same treatment.
        AR.u1 = Replace(_XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).@u1, ".", Komma)
        AR.u2 = Replace(_XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).@u2, ".", Komma)
        AR.gleissystemID = _XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).Elements("Gleisort").@gleissystemID
        AR.gleisID = _XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).Elements("Gleisort").@gleisID
        AR.parameter = Replace(_XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).Elements("Gleisort").@parameter, ".", Komma)
        AR.ausrichtung = _XE.Elements("AnimRoll").Elements("AnimElement")(_Index_1).Elements("Gleisort").@ausrichtung

        ' A spline is matched only when both its track system ID and its track ID equal the
        ' element's.
        Dim Spline_Gefunden = From _G In _Splines
                              Where _G.GleisSystemID = AR.gleissystemID And _G.GleisID = AR.gleisID
                              Select _G
        ' If several splines match, the last one's position, direction and curvature win. If none
        ' match, all five stay 0, the straight branch is taken and all six coordinates come out as
        ' 0.
        For Each Spline In Spline_Gefunden
            PX = Spline.PosX
            PY = Spline.PosY
            Rx = Spline.DirX
            Ry = Spline.DirY
            Rk = Spline.Kruemmung
        Next
        ' Zero curvature takes the straight formulas, every other case the curved ones.
        If Rk = 0 Then
            'gerade
            'Mitte
            singleWert = Rx * AR.parameter + PX
            ' Rdx is reused here for the Y value. In the straight case a point is start plus
            ' direction times parameter, divided by 100, with Y's sign flipped. Example: PX =
            ' 1000, Rx = 1, parameter = 250 gives 1250, so SX = 12.5.
            Rdx = Ry * AR.parameter + PY
            AR.SX = singleWert / 100
            AR.SY = Rdx / 100 * -1
            'Anfang
            parameter1 = AR.parameter - 100
            singleWert = Rx * parameter1 + PX
            Rdx = Ry * parameter1 + PY
            AR.SX1 = singleWert / 100
            AR.SY1 = Rdx / 100 * -1
            'Ende
            parameter1 = AR.parameter + 100
            singleWert = Rx * parameter1 + PX
            Rdx = Ry * parameter1 + PY
            AR.SX2 = singleWert / 100
            AR.SY2 = Rdx / 100 * -1
        Else
            'gekrümmt
            'Mitte
            Winkel = Rk * AR.parameter
            ' In the curved case the point is reached along the chord of the arc. The arc angle is
            ' curvature times parameter, the chord length is 2·R·sin(angle/2), and the start
            ' direction is turned by half the angle. Example: Rk = 0.01, parameter = 50 gives
            ' angle 0.5 and R = 100. The chord is 200·sin(0.25) ≈ 49.48, so with direction (1, 0)
            ' and P = 0, SX ≈ 0.479.
            Radius = 1 / Rk
            zweiRxSin = 2 * Radius * Math.Sin(Winkel / 2)
            Rdx = CSng(((Rx * Math.Cos(Winkel / 2) - Ry * Math.Sin(Winkel / 2)) * zweiRxSin + PX) / 100)
            Rdy = CSng(((Ry * Math.Cos(Winkel / 2) + Rx * Math.Sin(Winkel / 2)) * zweiRxSin + PY) / 100)
            AR.SX = Rdx
            AR.SY = Rdy * -1
            'Anfang
            WinkelBogen = Rk * (AR.parameter - 100)
            zweiRxSin = 2 * Radius * Math.Sin(WinkelBogen / 2)
            Rdx = CSng(((Rx * Math.Cos(WinkelBogen / 2) - Ry * Math.Sin(WinkelBogen / 2)) * zweiRxSin + PX) / 100)
            Rdy = CSng(((Ry * Math.Cos(WinkelBogen / 2) + Rx * Math.Sin(WinkelBogen / 2)) * zweiRxSin + PY) / 100)
            AR.SX1 = Rdx
            AR.SY1 = Rdy * -1
            'Ende
            WinkelBogen = Rk * (AR.parameter + 100)
            zweiRxSin = 2 * Radius * Math.Sin(WinkelBogen / 2)
            Rdx = CSng(((Rx * Math.Cos(WinkelBogen / 2) - Ry * Math.Sin(WinkelBogen / 2)) * zweiRxSin + PX) / 100)
            Rdy = CSng(((Ry * Math.Cos(WinkelBogen / 2) + Rx * Math.Sin(WinkelBogen / 2)) * zweiRxSin + PY) / 100)
            AR.SX2 = Rdx
            AR.SY2 = Rdy * -1
        End If
        Return AR
    End Function

    Function Schandlaft_Lesen(ByVal XE As XElement)
        Dim S As New Daten_Schandlaft
        Dim A As Atlas
        S.HorizonFile = XE.Elements("Schandlaft").@HorizonFile
        S.extX = XE.Elements("Schandlaft").@extX
        S.extY = XE.Elements("Schandlaft").@extY
        S.posX = XE.Elements("Schandlaft").@posX
        S.posY = XE.Elements("Schandlaft").@posY
        S.h_max = XE.Elements("Schandlaft").@h_max
        S.h_min = XE.Elements("Schandlaft").@h_min
        S.dichte = XE.Elements("Schandlaft").@dichte
        S.HoehenFile = XE.Elements("Schandlaft").@HoehenFile
        S.FarbenFile = XE.Elements("Schandlaft").@FarbenFile
        S.TexturenFile = XE.Elements("Schandlaft").@TexturenFile
        S.TextureBinFile = XE.Elements("Schandlaft").@TextureBinFile
        S.TextureScaleFile = XE.Elements("Schandlaft").@TextureScaleFile
        S.AtlasDFile = XE.Elements("Schandlaft").@AtlasDFile
        S.AtlasNFile = XE.Elements("Schandlaft").@AtlasNFile
        S.AtlasHFile = XE.Elements("Schandlaft").@AtlasHFile
        S.AtlasTexCount = XE.Elements("Schandlaft").@AtlasTexCount
        S.AtlasMipMap = XE.Elements("Schandlaft").@AtlasMipMap
        S.AtlasRatioX = XE.Elements("Schandlaft").@AtlasRatioX
        S.AtlasRatioY = XE.Elements("Schandlaft").@AtlasRatioY
        S.AtlasMinTexX = XE.Elements("Schandlaft").@AtlasMinTexX
        S.AtlasMinTexY = XE.Elements("Schandlaft").@AtlasMinTexY
        ' The count is taken once and the loop runs over indexes 0 to count - 1, so no Atlas
        ' children means no entries. Add requires S.Atlas to be a list already present on a new
        ' Daten_Schandlaft.
        Dim count = XE.Elements("Schandlaft").Elements("Atlas").Count
        For i = 0 To count - 1
            ' A new Atlas is created on each pass, so every list entry gets its own values.
            A = New Atlas
            A.Idx = XE.Elements("Schandlaft").Elements("Atlas")(i).@Idx
            A.TexId = XE.Elements("Schandlaft").Elements("Atlas")(i).@TexId
            A.tuB = XE.Elements("Schandlaft").Elements("Atlas")(i).@tuB
            A.tvB = XE.Elements("Schandlaft").Elements("Atlas")(i).@tvB
            A.tuE = XE.Elements("Schandlaft").Elements("Atlas")(i).@tuE
            A.tvE = XE.Elements("Schandlaft").Elements("Atlas")(i).@tvE
            A.flag = XE.Elements("Schandlaft").Elements("Atlas")(i).@flag
            S.Atlas.Add(A)
        Next
        Return S
    End Function

    ''' <summary>
    ''' Reads only the two attributes of the first "EEPLua" child.
    ''' </summary>
    Function LUA_Lesen(ByVal XE As XElement)
        Dim L As New Daten_EEPLua
        L.LUAS = XE.Elements("EEPLua").@LUAS
        L.LUAPath = XE.Elements("EEPLua").@LUAPath
        Return L
    End Function

    Function RT_Zaehlen(_XE As XElement)
        ' The RouteItems attribute of "Options" is converted to Integer. A missing attribute
        ' converts to 0, and a non-numeric one throws an InvalidCastException.
        Dim aRtZaehler As Integer = _XE.Elements("Options").@RouteItems
        Return aRtZaehler
    End Function

End Class
