''' <summary>
''' Holds a settings record in which every field is a String: flags with a b prefix, values with an
''' i prefix, time parts, eight sky colours and terrain options. No parsing happens here, so callers
''' convert each value and must decide what an unset field, which stays Nothing, means.
''' </summary>
Public Class Daten_Weather
    Public bRandom As String
    Public bClock As String
    Public bDay As String
    Public bNight As String
    Public bRain As String
    Public bWind As String
    Public bSnow As String
    Public bSun As String
    Public bMoon As String
    Public bClouds As String
    Public iRain As String
    Public iExtFog As String
    Public iWind As String
    Public iSnow As String
    Public iSunMoonOrientation As String
    Public iCloudsMlt As String
    Public iSeason As String
    Public iTimeSun As String
    Public iTimeMoon As String
    Public iTimeRandom As String
    Public TimeH As String
    Public TimeM As String
    Public TimeS As String
    ''' <summary>
    ''' TimeInSec is stored next to TimeH, TimeM and TimeS, and nothing here keeps the two forms in
    ''' agreement.
    ''' </summary>
    Public TimeInSec As String
    Public TimeStep As String
    Public DirLight As String
    Public Skycolor1 As String
    Public Skycolor2 As String
    Public Skycolor3 As String
    Public Skycolor4 As String
    Public Skycolor5 As String
    Public Skycolor6 As String
    Public Skycolor7 As String
    Public Skycolor8 As String
    Public BloomStart As String
    Public BloomPower As String
    Public EEP6FOV As String
    Public AFSANL As String
    Public TS1 As String
    Public TS2 As String
    Public TS3 As String
    Public TS4 As String
    Public TerrainLOD As String
    Public TerrainNoise As String
    Public LeftSideTraffic As String

End Class
