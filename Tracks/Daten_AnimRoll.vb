''' <summary>
''' Holds one record's track reference, colour, state flags and screen coordinates as public fields
''' with no logic, so other code sets and reads every value.
''' </summary>
Public Class Daten_AnimRoll
    Public gsbname As String
    ''' <summary>
    ''' ITRadius is a String here but an Integer in Daten_TELLAVEL_Object.
    ''' </summary>
    Public ITRadius As String
    Public u1 As Single
    Public u2 As Single
    Public gleissystemID As Integer
    Public gleisID As Integer
    Public parameter As Integer
    Public ausrichtung As Integer

    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public Anzeigen As Boolean
    Public Markiert As Boolean
    Public Gespeichert As Boolean
    ''' <summary>
    ''' These are three separate X/Y pairs, each starting at 0 until assigned.
    ''' </summary>
    Public SX As Single
    Public SY As Single
    Public SX1 As Single
    Public SY1 As Single
    Public SX2 As Single
    Public SY2 As Single
End Class
