''' <summary>
''' Holds a contact point record in which nearly every setting, including GleisID and GleisSystemID,
''' is a String, alongside Integer indices, colour, screen points, flags and tooltip values. Depot
''' starts as an empty list of Daten_Zugdepot entries, each with five Integers, so one contact can
''' own any number of them.
''' </summary>
Public Class Daten_KP

    Public TipTxt As String
    Public TipBGCR As Single
    Public TipBGCG As Single
    Public TipBGCB As Single
    Public TipShow As Integer

    Public KontaktNr As Integer
    ''' <summary>
    ''' GleisID is a String here, while Daten_Gleis.GleisID is an Integer, so matching a contact to
    ''' its track needs a conversion.
    ''' </summary>
    Public GleisID As String
    Public GleisSystemID As String
    Public KPIndex As Integer
    Public GLIndex As Integer
    Public Position As String
    Public ParaOderAnti As String
    Public fireOnAnti As String
    Public fireOnPara As String
    Public Teiler As String
    Public ActTeiler As String
    Public TrainSide As String
    Public Route As String
    Public Route2 As String
    Public SetType As String
    Public SetValue As String
    Public Delay As String
    Public ActDelay As String
    Public TrainID As String
    Public TrainID2 As String
    Public Light As String
    Public LastTrainID As String
    Public LastOfs As String
    Public ConnectF As String
    Public ConnectR As String
    Public VolDist As String
    Public zuStellung As String
    Public Wartender As String
    Public AxisPos As String
    Public AxisFiler As String
    Public NameFiler As String
    Public TrainNewName As String
    Public KontaktDist As String
    Public TrainDist As String
    Public LuaFn As String
    Public Group As String
    Public SignalData As String
    Public KontaktZiel As String
    Public Sound As String


    Public Wechseln As String
    Public clsid As String

    Public Status As String

    Public Rot As Integer
    Public Gruen As Integer
    Public Blau As Integer

    Public Markiert As Boolean
    Public Markiert_KP As Boolean
    ''' <summary>
    ''' Four screen points, SX/SY through SX3/SY3, are kept as separate Single pairs rather than as
    ''' a collection.
    ''' </summary>
    Public SX As Single
    Public SY As Single
    Public SX1 As Single
    Public SY1 As Single
    Public SX2 As Single
    Public SY2 As Single
    Public SX3 As Single
    Public SY3 As Single
    Public Anzeigen As Boolean

    Public Loeschen As Boolean
    Public BereitsGespeichert As Boolean
    Public BereitsGeloscht As Boolean

    Public AnzeigeFilter As Boolean

    Public Depot As New List(Of Daten_Zugdepot)


End Class

''' <summary>
''' All five fields are Integers that default to 0 until set, so a zero value may simply mean the
''' field was never assigned.
''' </summary>
Public Class Daten_Zugdepot

    Public TrainID As Integer
    Public RouteID As Integer
    Public Speed As Integer
    Public Time As Integer
    Public Dir As Integer


End Class
