''' <summary>
''' Describes one placed object as public fields: its ImmoTyp, identifiers, effect values, a Double
''' position with direction, normal and binormal vectors, colour, marking and save flags, screen
''' coordinates and tooltip values. Its lists nest further records (moving parts, parameter pairs,
''' rail-model details and TELLAVEL objects), so one instance can own a whole tree of data. Typ
''' starts as Immobilie because Immobilie is the enum's zero value.
''' </summary>
Public Class Daten_GO_Immobilie
    Public IM_Index As Integer
    Public Typ As ImmoTyp
    Public AnzeigeFilter As Boolean

    Public GebaudesammlungID As Integer
    Public gsbname As String

    Public Smoke As Integer
    Public Fire As Integer
    Public Light As Integer

    Public ImmoIdx As Integer
    Public Swim As Single
    Public kollektorID As Integer
    Public Key_Id As Integer
    Public DKWType As Integer
    Public weichenstellung As Integer

    ''' <summary>
    ''' Progress and Duration are Strings here, unlike the Single Duration in Daten_3DKamera, so
    ''' they must be parsed before use in calculations.
    ''' </summary>
    Public Progress As String
    Public Duration As String

    ''' <summary>
    ''' BeweglichesTeil, Modell, Achsdetails and TELLAVEL_Inhalt are all created with the object and
    ''' start empty.
    ''' </summary>
    Public BeweglichesTeil As New List(Of Daten_BeweglichesTeil)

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

    Public Modell As New List(Of Daten_Modell)
    Public AlteID As Integer
    Public Achsdetails As New List(Of Daten_Modell_RM)
    Public DisableShadow As Integer
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer

    Public Markiert As Boolean
    Public Markiert_KP As Boolean
    Public Anzeigen As Boolean
    Public Loeschen As Boolean
    Public BereitsGespeichert As Boolean
    Public BereitsGeloscht As Boolean

    Public Bemerkung As String

    Public SX As Single
    Public SY As Single
    Public ZX As Single
    Public ZY As Single
    Public Modellname As String

    Public TELLAVEL_Inhalt As New List(Of Daten_TELLAVEL_Object)

    Public TipTxt As String
    Public TipBGCR As Single
    Public TipBGCG As Single
    Public TipBGCB As Single

End Class

''' <summary>
''' Moko: a building that carries a collector of track pieces.
''' </summary>
Public Enum ImmoTyp
    Immobilie
    Moko
End Enum

''' <summary>
''' Parameter and Velocity are Strings here, while Daten_Achse stores fields with the same names as
''' Single.
''' </summary>
Public Class Daten_Modell
    Public Parameter As String
    Public Velocity As String

End Class

Public Class Daten_BeweglichesTeil
    Public Parameter As String
    Public Settings As String
    Public count As Integer
    Public teilid As Integer
    Public kollektorID As Integer

End Class
