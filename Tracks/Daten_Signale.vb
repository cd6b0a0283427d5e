''' <summary>
''' Holds one signal as public fields: identity and track references, position and trigger settings,
''' a list of Fn strings and a list of Daten_SG_Routen, plus colour, display flags, several screen
''' points and tooltip values. Each route keeps target, start, stop and colour values and three
''' pairs of Integer lists.
''' </summary>
Public Class Daten_Signal
    Public SgID As Integer
    Public GleisID As Integer
    Public GleisSystem As Integer
    Public SGIndex As Integer
    Public GLIndex As Integer
    Public Position As Single
    Public ParaOderAnti As Integer
    Public fireOnAnti As Integer
    Public fireOnPara As Integer
    Public clsid As String
    Public name As String
    Public Key_ID As Integer
    Public KontaktZiel As Integer
    Public stellung As Integer
    Public wirkungsdistanz As Single
    Public StopAt As Integer
    Public Delay As Integer
    Public ActDelay As Integer
    Public SignalData As String
    ''' <summary>
    ''' Count and Routes are stored separately from the Fn and Route lists, so nothing here keeps
    ''' them equal to those lists' Count.
    ''' </summary>
    Public Count As Integer
    Public Fn As New List(Of String)
    Public Hofs As Single
    Public Vofs As Single
    Public Routes As Integer
    Public Route As New List(Of Daten_SG_Routen)
    Public Status As String
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public Markiert As Boolean
    Public Markiert_KP As Boolean
    Public SG_Typ As String
    Public Anzeigen As Boolean
    Public TextAnzeigen As Boolean
    Public Loeschen As Boolean
    Public BereitsGespeichert As Boolean
    Public BereitsGeloscht As Boolean
    Public SX As Single
    Public SY As Single
    Public SX1 As Single
    Public SY1 As Single
    Public SX2 As Single
    Public SY2 As Single
    Public SX3 As Single
    Public SY3 As Single
    Public SX4 As Single
    Public SY4 As Single
    Public SXT As Single
    Public SYT As Single

    Public TipTxt As String
    Public TipBGCR As Single
    Public TipBGCG As Single
    Public TipBGCB As Single

    Public AnzeigeFilter As Boolean

End Class

Public Class Daten_SG_Routen

    Public Target As Integer
    Public Start As Single
    Public StopS As Single
    Public Color As Single
    ''' <summary>
    ''' The lists come in pairs of the same element type, such as Tracks and TracksDir; nothing here
    ''' keeps a pair the same length, so code that reads a pair by a shared index must ensure that
    ''' itself.
    ''' </summary>
    Public Tracks As New List(Of Integer)
    Public TracksDir As New List(Of Integer)

    Public OpenSignal As New List(Of Integer)
    Public OpenSignalStat As New List(Of Integer)

    Public CloseSignal As New List(Of Integer)
    Public CloseSignalStat As New List(Of Integer)

End Class
