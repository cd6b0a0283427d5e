''' <summary>
''' A connection refers to its two tracks by Integer ID, not by object reference.
''' </summary>
Public Class Daten_Verbindung
    Public GleisID1 As Integer
    Public Anschluss1 As String
    Public GleisID2 As Integer
    Public Anschluss2 As String
    ''' <summary>
    ''' Anschluss1/2 as connector numbers: 0 Anfang, 1 Ende, 2 EndeAbzweig, 3 EndeKoAbzweig.
    ''' </summary>
    Public GleisAnschluss1 As Integer
    Public GleisAnschluss2 As Integer
    Public SystemID As Integer

    Public GLVIndex As Integer


    Public BereitsGespeichert As Boolean
    Public Loeschen As Boolean
    Public BereitsGeloscht As Boolean

End Class
