''' <summary>
''' Holds one track piece as public fields: identity and system IDs, switch and signal settings,
''' geometry values such as curvature, torsion and length, and a Double position with direction,
''' normal and binormal vectors. Further groups carry four neighbour references, several sets of
''' screen coordinates and rectangle values, start and end angles, display flags and tooltip data.
''' ListeDKWGleise is the only collection and starts empty; every other field keeps its type's
''' default until it is set.
''' </summary>
Public Class Daten_Gleis

    Public GleisSystemID As Integer
    Public SystemID As Integer
    Public GleisID As Integer
    Public clsid As String
    Public data As String
    Public scale As Double
    Public ElectSideS As Double
    Public ElectSideE As Double
    Public weichenstellung As Integer
    Public SignalData As Integer
    Public NextSigFn1 As Integer
    Public NextSigFn2 As Integer
    Public NextSigFn3 As Integer
    Public NextSigFn4 As Integer
    Public NextSigFn5 As Integer
    Public Mode As Integer
    Public stil As Integer
    Public gsbname As String
    Public Key_ID As Integer
    Public KontaktZiel As Integer
    Public Anfangfuehrungsverdrehung As Double
    Public Kruemmung As Double
    Public Torsion As Double
    Public Fuehrungsverdrehung As Double
    Public Kurve As Double
    Public Laenge As Double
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
    Public DKWType As Integer
    Public ImmoIDX As Integer
    Public KollektorID As Integer
    Public ListeDKWGleise As New List(Of Integer)
    Public WeichenstellungDKW As Integer

    Public Markiert As Boolean
    Public Markiert_KP As Boolean
    Public Markiert_FS As Boolean
    Public Anzeigen As Boolean
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public Status As Integer
    Public Loeschen As Boolean
    Public BereitsGespeichert As Boolean
    Public BereitsGeloscht As Boolean

    ''' <summary>
    ''' These four links are Integers that default to 0, so code following them cannot tell an unset
    ''' link from one that points at ID 0 without some other check.
    ''' </summary>
    Public Anfang As Integer
    Public Fahrt As Integer
    Public Abzweig As Integer
    Public KoAbzweig As Integer

    Public Gerade As Boolean

    Public SX As Single
    Public SY As Single
    Public SXT As Single
    Public SYT As Single
    Public ZX As Single
    Public ZY As Single

    Public SX1 As Single
    Public SY1 As Single
    Public SX2 As Single
    Public SY2 As Single

    Public RE_L As Double
    Public RE_T As Double
    Public RE_W As Double
    Public RE_H As Double

    Public Startwinkel As Double
    Public Endwinkel As Double

    Public TELLAVELGewaehlt As Boolean
    ''' <summary>
    ''' StilName and NameStil are separate fields, so setting one leaves the other unchanged.
    ''' </summary>
    Public StilName As String

    Public type As String
    Public TrackSystemNumber As Integer
    Public u3 As Single

    Public TipTxt As String
    Public TipBGCR As Single
    Public TipBGCG As Single
    Public TipBGCB As Single
    Public TipShow As Integer

    Public NoSound As Integer
    Public Index As Integer

    Public AnzeigeFilter As Boolean

    Public NameStil As String

    ''' <summary>
    ''' EMG, ZMG, DMG and VMG are four independent Booleans; nothing here keeps them mutually
    ''' exclusive.
    ''' </summary>
    Public EMG As Boolean
    Public ZMG As Boolean
    Public DMG As Boolean
    Public VMG As Boolean

End Class
