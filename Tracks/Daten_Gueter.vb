''' <summary>
''' Holds one record as public fields: colour, gsbname, a Double position with direction, normal and
''' binormal vectors, display and marking flags, and a screen position, with no behaviour.
''' </summary>
Public Class Daten_Gueter

    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public gsbname As String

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

    Public Markiert As Boolean
    Public Anzeigen As Boolean
    Public Loesch_Markierung As Boolean
    Public SX As Single
    Public SY As Single

End Class
