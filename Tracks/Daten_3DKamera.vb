''' <summary>
''' Holds one camera record as public fields with no behaviour: settings mostly as Single, two track
''' locations each split into system, track, parameter and orientation, look and direction
''' components, and colour, screen-position and marking flags. Nothing is validated or computed
''' here, so the code that fills or reads these fields decides their ranges and meanings.
''' </summary>
Public Class Daten_3DKamera

    Public Geschwindigkeit As Single
    Public Duration As Single
    Public NextID As Integer


    Public id As Integer
    Public name As String
    Public DOF As Single
    Public Dynamic As Single
    Public FocalIdx As Single
    Public FStopIdx As Single
    Public TakeSwitch As Single
    Public TrainID As Single
    Public SubDist As Single
    Public DOFSubDist As Single
    Public DOFShiftNear As Single
    Public DOFShiftFar As Single
    ''' <summary>
    ''' MarkedZOfs is the only setting kept as a String, so callers must convert it before doing any
    ''' arithmetic with it.
    ''' </summary>
    Public MarkedZOfs As String
    Public Gyroscope As Single
    Public Select_ As Single
    Public Interpolate As Single
    Public FOV As Single
    Public SleepB As Single
    Public SleepE As Single
    Public ITScale As Single
    Public ITSpeed As Single
    Public ITMode As Single
    Public ITTime As Single
    Public ITRepeat As Single
    Public ITColor As Single
    Public Beschreibung As String
    ''' <summary>
    ''' Gleisort and Gleisort2 share the same four-part layout, so code that handles one location
    ''' should handle the other the same way.
    ''' </summary>
    Public Gleisort_GleissystemID As Integer
    Public Gleisort_gleisID As Integer
    Public Gleisort_parameter As Single
    Public Gleisort_ausrichtung As Integer
    Public Gleisort2_GleissystemID As Integer
    Public Gleisort2_gleisID As Integer
    Public Gleisort2_parameter As Single
    Public Gleisort2_ausrichtung As Integer
    Public Look1_x As Single
    Public Look1_y As Single
    Public Look1_z As Single
    Public Dir_x As Single
    Public Dir_y As Single
    Public Dir_z As Single

    Public Art As String


    Public Status As Integer
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public SX As Single
    Public SY As Single
    Public Anzeigen As Boolean
    Public Markiert As Boolean
    Public MarkiertKP As Boolean
    Public Loesch_Markierung As Boolean
    Public Loeschen As Boolean
    Public Bemerkung As String
    Public TELLAVELGewaehlt As Boolean

End Class
