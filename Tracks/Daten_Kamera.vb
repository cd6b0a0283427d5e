''' <summary>
''' Holds a camera record whose optical settings are mostly Strings, with Dynamic and FocalIdx as
''' Integers. Alongside them it keeps a Double position frame, Status as a String, and colour,
''' screen-position and flag fields.
''' </summary>
Public Class Daten_Kamera

    Public name As String
    ''' <summary>
    ''' Daten_3DKamera stores these same setting names as Single, so copying between the two classes
    ''' needs a string conversion in each direction.
    ''' </summary>
    Public DOF As String
    Public Dynamic As Integer
    Public FocalIdx As Integer
    Public FStopIdx As String
    Public SubDist As String
    Public DOFSubDist As String
    Public DOFShiftNear As String
    Public DOFShiftFar As String
    Public FOV As String
    Public TakeSwitch As String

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

    Public Status As String
    Public SX As Single
    Public SY As Single
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer

    Public Anzeigen As Boolean
    Public Loesch_Markierung As Boolean
    Public Loeschen As Boolean
    Public Bemerkung As String
    Public Markiert As Boolean
    Public MarkiertKP As Boolean
    Public TELLAVELGewaehlt As Boolean

End Class
