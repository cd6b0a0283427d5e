''' <summary>
''' A connection refers to its two tracks by Integer ID, not by object reference.
''' </summary>
Public Class Daten_Verbindung
    Public GleisID1 As Integer
    Public Anschluss1 As String
    Public GleisID2 As Integer
    Public Anschluss2 As String
    Public SystemID As Integer

    Public GLVIndex As Integer


    Public BereitsGespeichert As Boolean
    Public Loeschen As Boolean
    Public BereitsGeloscht As Boolean

End Class
