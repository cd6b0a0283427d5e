''' <summary>
''' Holds a timetable record with identifiers, a name, a list of detail entries, four Integer lists,
''' and save and delete flags. Each Daten_TT_Details entry carries Time, Signal, Effect and Route
''' alongside separate Stunde, Minute and Sekunde fields, and nothing here derives one set from the
''' other.
''' </summary>
Public Class Daten_TimeTable

    Public TableID As Integer
    Public VehicleID As Integer
    Public TTId As Integer
    Public TTName As String
    Public TTDetails As New List(Of Daten_TT_Details)

    Public TTTime As New List(Of Integer)
    Public TTSignal As New List(Of Integer)
    Public TTEffect As New List(Of Integer)
    Public TTRoute As New List(Of Integer)

    Public BereitsGespeichert As Boolean
    Public ZuLoeschen As Boolean
    Public Geloescht As Boolean
End Class

Public Class Daten_TT_Details

    Public Time As Integer
    Public Signal As Integer
    Public Effect As Integer
    Public Route As Integer
    Public Stunde As Integer
    Public Minute As Integer
    Public Sekunde As Integer
    Public PosX As Integer
    Public PosY As Integer
    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer
    Public ZuLoeschen As Boolean
    Public BereitsGespeichert As Boolean
    Public Geloescht As Boolean
    Public Markiert As Boolean

End Class
