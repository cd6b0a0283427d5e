''' <summary>
''' Every list in a model record is created with it, so a new model has empty lists and never
''' Nothing.
''' </summary>
Public Class Daten_Modell_RM

    'Modell besitzt eine Kabine? 
    Public isCabin As Boolean

    'Modell erzeugt Rauch?
    Public isSmoke As Boolean
    Public isDust As Boolean
    Public isFire As Boolean
    Public isLight As Boolean
    Public isBefahrbar As Boolean
    Public isBeladbar As Boolean

    Public isWindeinfluss As Boolean
    Public isZugeinfluss As Boolean


    ' Daten von LoadRailmodel.Lod
    Public Lod As New List(Of Daten_LOD)

    ' Daten von LoadRailmodel.rmt
    Public TrackID As Integer

    ' Daten von LoadRailmodel.MaterialReplace
    Public UserTexture As New List(Of Boolean)  ' Index 0...4

    ' Daten von LoadRailmodel.Sound
    Public Sound As New List(Of Daten_Sound)


    ' Die komplette Leistungsdatei ist zusammengefaßt hier im Objekt
    Public Leistung As New List(Of Daten_Leistung)
    ''' <summary>
    ''' Leistung and Achsen are both lists, so one model can carry more than one entry of each.
    ''' </summary>
    Public Achsen As New List(Of Daten_Achsen)

End Class

Public Class Daten_Leistung
    ' aus LoadRailmodel.sr9
    Public fWeight As Single
    Public fMaxBreaks As Single
    Public fBreaks As Single
    Public fFrontBumper As Single
    Public fBackBumper As Single

    ' aus LoadRailmodel.sr9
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
    ''' <summary>
    ''' iGearCnt is stored apart from the ten fGear fields, and this class does not limit it to 10.
    ''' </summary>
    Public iGearCnt As Integer

End Class

Public Class Daten_Achsen

    Public AchsenNummer As Integer   ' Laufende AchsenNummer (keine Reihenfolge)
    Public AchsenName As String     ' Name der Achse nach links drehend beginnend oben links (keine Reihenfolge)

    ''' <summary>
    ''' Visual Basic ignores case in names, so no other member of this class can be named fmin or
    ''' fmax.
    ''' </summary>
    Public fMax As Single
    Public FMin As Single
End Class

Public Class Daten_Sound

    Public AxisSnd As Boolean
    Public VehicleSnd As Boolean
    Public DebrisSnd As Boolean
    Public WaterSnd As Boolean

End Class


Public Class Daten_LOD

    ''' <summary>
    ''' AnzahlLod is separate from the five Lod fields, and this class does not tie them together.
    ''' </summary>
    Public AnzahlLod As Integer

    ' Daten von LoadRailmodel.Lod
    Public Lod0 As Integer  ' Index 0...4
    Public Lod1 As Integer  ' Index 0...4
    Public Lod2 As Integer  ' Index 0...4
    Public Lod3 As Integer  ' Index 0...4
    Public Lod4 As Integer  ' Index 0...4

End Class


Public Class Daten_Routen_Sound
    ' sound.tsd

    Public ID As Integer
    Public Name As String
    Public zuLoeschen As Boolean
    Public Markiert As Boolean
    Public BereitsGespeichert As Boolean
    Public VollerPfad As String

End Class

Public Class Daten_Signal_Achsen
    ' Der Name des Paketes 01 für Achsen Converter
    Public Name As String

    ' Liste der Begriffe_Achsen
    Public ListeAchsen As New List(Of String)

    ' Kann das Signal mehrbegriffig sein.
    Public Mehrbegriffig As Boolean

    ' Name des Paketes 02.rmv
    Public NameDatei As String

    ' Name des Paketes 02.eepp
    Public NameDateiERW As String

    ' Name des Ressourcen Pfades
    Public NameResPfad As String

    ''' <summary>
    ''' KompletterPfad is held on its own, and nothing here builds it from NameResPfad or NameDatei.
    ''' </summary>
    Public KompletterPfad As String

    'Zuordnung Begriff_zu Anzeigeelement
    Public Bedeutung As New List(Of Daten_Bemerkung)


End Class

''' <summary>
''' Daten_Signal_Achsen and Daten_Signalbegriffe share this class for their Bedeutung lists.
''' </summary>
Public Class Daten_Bemerkung
    ' *** Aus der Lua kann man Achse (z. B. L) erfahren. ***
    Public Name As String

    ' *********** Anzeigeelementname *****************
    Public Bedeutung As String

End Class

Public Class Daten_Signalbegriffe
    ' *************** Einteilung der einzelnen Funktionen *********************

    ' *************** Anzeigeelement --> Bedeutung  Achse(n) *************** 
    Public Bedeutung As New List(Of Daten_Bemerkung)


End Class
