' Holds plain record classes with public fields and no methods, arranged as containers that own
' lists of child records: options hold route and sound name/ID lists, collector records hold track
' references, building collections hold placed objects, and train records hold rolling stock with
' further nested lists. Every List field is created by its initializer, so a new instance starts
' with empty lists rather than Nothing. String fields start as Nothing, and numbers and Booleans
' start as zero and False. The Tracks class part here adds no members.
Partial Public Class Tracks

End Class

Public Class Daten_Options
    Public RouteItems As String
    Public SoundItems As String
    ''' <summary>
    ''' These lists are filled separately from the RouteItems and SoundItems strings, and nothing in
    ''' this class keeps the strings and lists in step.
    ''' </summary>
    Public Routes As New List(Of RT_Details)
    Public Sounds As New List(Of RT_Details)
End Class

Public Class RT_Details
    Public Name As String
    Public ID As Integer
End Class

Public Class Daten_Kollektor
    Public KLIndex As Integer
    Public ID As Integer
    ''' <summary>
    ''' A position triple is followed by three more X/Y/Z triples, and the class does not normalize
    ''' or relate any of them.
    ''' </summary>
    Public PosX As Double
    Public PosY As Double
    Public PosZ As Double
    Public DirX As Double
    Public DirY As Double
    Public DirZ As Double
    Public NorX As Double
    Public NorY As Double
    Public NorZ As Double
    Public BinX As Double
    Public BinY As Double
    Public BinZ As Double
    ''' <summary>
    ''' Each Kol pairs a track ID with a track-system ID, so the same track ID can appear more than
    ''' once under different systems.
    ''' </summary>
    Public Gleis As New List(Of Kol)
    Public BereitsGespeichert As Boolean
    Public Loeschen As Boolean
    Public BereitsGeloscht As Boolean
End Class

Public Class Kol
    Public gleisID As Integer
    Public gleissystemID As Integer
End Class

Public Class Daten_Immobilien
    Public GebaudesammlungID As Integer
    Public Immobilien As New List(Of Immo)
End Class

Public Class Immo
    Public Modell As String
    Public gsbname As String
    Public Smoke As String
    Public Fire As String
    Public Light As String
    ''' <summary>
    ''' ImmoIdx and kollektorID are Strings here, while Daten_RM declares ImmoIdx as Integer, so
    ''' code that links the two must convert between them.
    ''' </summary>
    Public ImmoIdx As String
    Public Treeshake As String
    Public kollektorID As String
    Public PosX As Double
    Public PosY As Double
    Public PosZ As Double
    Public DirX As Double
    Public DirY As Double
    Public DirZ As Double
    Public NorX As Double
    Public NorY As Double
    Public NorZ As Double
    Public BinX As Double
    Public BinY As Double
    Public BinZ As Double
    Public ITRadius As Single
    Public u1 As String
    Public u2 As String
End Class

Public Class Daten_ZV
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public Markiert As Boolean
    Public MarkiertKP As Boolean
    Public SX As Single
    Public SY As Single
    Public SX1 As Single
    Public SY1 As Single
    Public SX2 As Single
    Public SY2 As Single
    Public Anzeigen As Boolean
    Public Gespeichert As Boolean
    Public Loeschmarkierung As Boolean
    Public ZugId As Integer
    Public Geschwindigkeit As Single
    Public autopilot As Integer
    Public sollgeschwindigkeit As Single
    Public sollgeschwindigkeit_kp As Single
    Public wirkungsdistanz As Single
    Public kupplungvorn As Integer
    Public kupplunghinten As Integer
    Public Route As Integer
    Public LastDir As Integer
    Public clsid As String
    Public name As String
    Public LightStat As Integer
    Public GleisSystemID As Integer
    Public GleisID As Integer
    Public parameter As Single
    Public ausrichtung As Integer
    Public Rollmaterial As New List(Of Daten_RM)
    Public Hide As Integer
End Class

Public Class Daten_RM
    Public clsid As String
    Public ausrichtung As Integer
    Public bremsung As Single
    Public Flags As Integer
    Public Masse As Integer
    Public Reibung As Single
    Public maxbremsung As Single
    Public vUeberhang As Single
    Public hUeberhang As Single
    Public TotalDist As Single
    Public name As String
    Public typ As String
    Public LightStat As Single
    Public Hook As Integer
    Public RollIdx As Integer
    Public ActCabin As Integer
    Public ImmoIdx As Integer
    Public zuStellung As Integer
    Public Wartender As Integer
    Public Zugmaschine As New List(Of Daten_Zugmaschine)
    Public Modell As New List(Of Daten_Achse)
    Public AxisPreset As New List(Of Daten_AxisPreset)
    ''' <summary>
    ''' Because this is declared As Object, any type can be stored in it, and members used on it are
    ''' resolved at run time.
    ''' </summary>
    Public ModellDetails As Object
End Class

Public Class Daten_AxisPreset
    ''' <summary>
    ''' No length is enforced, so the list can hold any number of Single values, including none.
    ''' </summary>
    Public e As New List(Of Single)
End Class
