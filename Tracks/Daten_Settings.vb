''' <summary>
''' Holds settings in which only TrainElect and AutoSwitch are Integers and everything else is a
''' String. The String fields cover the camera's position frame and state, the plan's zoom and
''' position, and one hotkey field for each letter from A to Z.
''' </summary>
Public Class Daten_Settings

    Public TrainElect As Integer
    Public AutoSwitch As Integer

    ''' <summary>
    ''' The twelve ActCamera components are separate Strings, so rebuilding a position with its
    ''' direction, normal and binormal vectors means parsing each one.
    ''' </summary>
    Public ActCamera_POSX As String
    Public ActCamera_POSY As String
    Public ActCamera_POSZ As String
    Public ActCamera_DIRX As String
    Public ActCamera_DIRY As String
    Public ActCamera_DIRZ As String
    Public ActCamera_NORX As String
    Public ActCamera_NORY As String
    Public ActCamera_NORZ As String
    Public ActCamera_BINX As String
    Public ActCamera_BINY As String
    Public ActCamera_BINZ As String

    Public ActCamera_Mode As String
    Public ActCamera_No As String
    Public ActCamera_Persp As String
    Public ActCamera_Timer As String

    Public ActZugId As String
    Public ActRollIdx As String

    Public Plan2DZoom As String
    Public Plan2DPosX As String
    Public Plan2DPosY As String

    Public GREAT_CL As String

    ''' <summary>
    ''' The hotkeys are 26 named fields rather than a collection, so code that loops over them must
    ''' name every field explicitly.
    ''' </summary>
    Public THotKey_A As String
    Public THotKey_B As String
    Public THotKey_C As String
    Public THotKey_D As String
    Public THotKey_E As String
    Public THotKey_F As String
    Public THotKey_G As String
    Public THotKey_H As String
    Public THotKey_I As String
    Public THotKey_J As String
    Public THotKey_K As String
    Public THotKey_L As String
    Public THotKey_M As String
    Public THotKey_N As String
    Public THotKey_O As String
    Public THotKey_P As String
    Public THotKey_Q As String
    Public THotKey_R As String
    Public THotKey_S As String
    Public THotKey_T As String
    Public THotKey_U As String
    Public THotKey_V As String
    Public THotKey_W As String
    Public THotKey_X As String
    Public THotKey_Y As String
    Public THotKey_Z As String

End Class
