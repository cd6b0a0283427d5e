' Reads and appends route, sound and timetable records that are kept as numbered attributes on the
' first Options or TimeTable element of an XML tree. Each list's count lives in an attribute
' (RouteItems, SoundItems, TimeTableItems). The readers fetch one record at index n by building
' names like RouteId_n, with n running from 0 to the count minus one, as the writers number them.
' The writers append only records not yet flagged as stored, raise the count and then set the
' flag, which the readers also set on what they load. Reading timetables advances the shared Rot,
' Gruen and Blau fields through FarbeFestlegen, so each detail row gets the next colour in
' sequence.
Option Explicit On
Imports System
Imports System.IO
Imports System.Xml.Linq
Imports System.Math


Partial Public Class Tracks

#Region "Routen Merker"
    ''' <summary>
    ''' Only _Was = 3 does any work; it returns 3 on success and -1 for any other _Was or on any
    ''' exception. Example with RouteItems = 2 and two new entries: it adds RouteId_2/RouteName_2
    ''' and RouteId_3/RouteName_3 and leaves RouteItems at 4.
    ''' </summary>
    Public Function RT_Schreiben(ByVal _XE As XElement, ByVal DS As List(Of Daten_Routen_Sound), ByVal _Was As Integer) As Integer
        Dim Was As Integer = -1

        If _Was = 1 Then
            ' neue Werte schreiben
        ElseIf _Was = 2 Then
            ' vorhandene Werte editieren
        ElseIf _Was = 3 Then
            ' vorhandene Werte löschen
            Try
                ' The deferred query skips entries flagged zuLoeschen and entries already written,
                ' so calling again does not write the same item twice.
                Dim NewDatenAnzahl = From Liste In DS
                            Where Liste.zuLoeschen = False And Liste.BereitsGespeichert = False Select Liste

                Dim x As Integer
                ' Only entries not yet stored are added, numbered on from the stored RouteItems
                ' count, so existing RouteId_n entries keep their numbers.
                x = _XE.Elements("Options").@RouteItems
                For Each Item In NewDatenAnzahl
                    ' The count is that of the RouteId_n entries stored once this one is added.
                    _XE.Elements("Options").@RouteItems = x + 1
                    Dim OptionsElemente As List(Of XElement) = _XE.Elements("Options").ToList
                    ' XElement.Add throws if an attribute of that name already exists; the Catch
                    ' then returns -1, while the attributes and count written for earlier items
                    ' stay in place.
                    OptionsElemente(0).Add(New XAttribute("RouteId_" & x, Item.ID))
                    OptionsElemente(0).Add(New XAttribute("RouteName_" & x, Item.Name))
                    ' Setting this flag is what keeps the query's filter from picking the item up
                    ' on a later call.
                    Item.BereitsGespeichert = True
                    x = x + 1
                Next
                Was = 3
            Catch
                Was = -1
            End Try
        End If
        Return Was
    End Function
    ''' <summary>
    ''' Throws NullReferenceException if RouteId_n or RouteName_n is missing, because Path is used
    ''' without a check. The result is flagged as stored, so RT_Schreiben will not write it again.
    ''' </summary>
    Public Function RT_Lesen(ByVal _XE As XElement, ByVal _Item As Integer)

        Dim Path As XAttribute
        Dim _Path As String
        Dim DS As New Daten_Routen_Sound

        _Path = "RouteId_" & _Item
        Path = _XE.Elements("Options")(0).Attribute(_Path)
        DS.ID = Path.Value.ToString
        _Path = "RouteName_" & _Item
        Path = _XE.Elements("Options")(0).Attribute(_Path)
        DS.Name = Path.Value.ToString

        DS.zuLoeschen = False
        DS.Markiert = False
        DS.BereitsGespeichert = True
        Return DS
    End Function

#End Region
#Region "Sound Merker"
    ''' <summary>
    ''' Returns the SoundItems value on the first Options element, which is how many
    ''' SndId_n/SndName_n pairs SND_Schreiben has numbered. It throws when there is no Options
    ''' element.
    ''' </summary>
    Public Function SND_Zaehlen(ByVal _XE As XElement)
        Dim SND_Anzahl As Integer
        Dim QUERY As List(Of XElement)
        QUERY = _XE.Elements("Options").ToList
        SND_Anzahl = QUERY(0).@SoundItems

        Return SND_Anzahl
    End Function
    ''' <summary>
    ''' Follows the same scheme as RT_Schreiben, but uses SoundItems and the SndId_n/SndName_n
    ''' attributes, and returns 3 or -1 in the same way.
    ''' </summary>
    Public Function SND_Schreiben(ByVal _XE As XElement, ByVal DS As List(Of Daten_Routen_Sound), ByVal _Was As Integer) As Integer

        Dim Was As Integer = -1
        If _Was = 1 Then
            ' neue Werte schreiben
        ElseIf _Was = 2 Then
            ' vorhandene Werte editieren
        ElseIf _Was = 3 Then
            ' vorhandene Werte löschen
            Try
                Dim NewDatenAnzahl = From Liste In DS
                            Where Liste.zuLoeschen = False And Liste.BereitsGespeichert = False Select Liste

                Dim x As Integer
                x = _XE.Elements("Options").@SoundItems
                For Each Item In NewDatenAnzahl
                    _XE.Elements("Options").@SoundItems = x + 1
                    Dim OptionsElemente As List(Of XElement) = _XE.Elements("Options").ToList
                    OptionsElemente(0).Add(New XAttribute("SndId_" & x, Item.ID))
                    OptionsElemente(0).Add(New XAttribute("SndName_" & x, Item.Name))
                    Item.BereitsGespeichert = True
                    x = x + 1
                Next
                Was = 3
            Catch
                Was = -1
            End Try
        End If
        Return Was
    End Function
    Public Function SND_Lesen(ByVal _XE As XElement, ByVal _Item As Integer)
        Dim Path As XAttribute
        Dim _Path As String
        Dim DS As New Daten_Routen_Sound
        _Path = "SndId_" & _Item
        Path = _XE.Elements("Options")(0).Attribute(_Path)
        DS.ID = Path.Value.ToString
        _Path = "SndName_" & _Item
        Path = _XE.Elements("Options")(0).Attribute(_Path)
        DS.Name = Path.Value.ToString
        DS.zuLoeschen = False
        DS.BereitsGespeichert = True
        DS.Markiert = False
        ' VollerPfad gets the stored name, because no separate path attribute is kept.
        DS.VollerPfad = DS.Name
        Return DS
    End Function
#End Region
#Region "TimeTable"
    Public Function TimeTable_Zaehlen(ByVal _XE As XElement)
        Dim TT_Anzahl As Integer
        Dim QUERY As List(Of XElement)

        QUERY = _XE.Elements("TimeTable").ToList
        ' Gives the count of timetables; TimeTable_Lesen reads one at an index from 0 to this
        ' count minus one.
        TT_Anzahl = QUERY(0).@TimeTableItems
        Return TT_Anzahl
    End Function
    Public Function TimeTable_Lesen(ByVal _XE As XElement, ByVal _Item As Integer)

        Dim Path As XAttribute
        Dim _Path As String


        Dim DS As New Daten_TimeTable
        Dim TT_Anzahl As Integer

        TT_Anzahl = _XE.Elements("TimeTable").@TimeTableItems

        _Path = "VehicleId_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        DS.VehicleID = Path.Value.ToString

        _Path = "TableId_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        DS.TableID = Path.Value.ToString


        _Path = "TTName_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        DS.TTName = Path.Value.ToString

        _Path = "TTId_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        DS.TTId = Path.Value.ToString

        _Path = "TTName_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        DS.TTName = Path.Value.ToString

        _Path = "TTCount_" & _Item
        Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
        ' This is the number of detail rows. With 0, DetailsCount becomes -1 and the loop below
        ' does not run.
        Dim TTCount As Integer = Path.Value.ToString

        Dim DetailsCount As Integer = TTCount - 1
        For x = 0 To DetailsCount
            Dim _TTDetailItem As New Daten_TT_Details()

            ' Detail attributes are keyed by timetable index and row index, for example TTTime_2_0
            ' for the first row of timetable 2.
            _Path = "TTTime_" & _Item & "_" & x
            Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
            _TTDetailItem.Time = Path.Value.ToString
            _Path = "TTSignal_" & _Item & "_" & x
            Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
            _TTDetailItem.Signal = Path.Value.ToString
            _Path = "TTEffect_" & _Item & "_" & x
            Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
            _TTDetailItem.Effect = Path.Value.ToString
            _Path = "TTRoute_" & _Item & "_" & x
            Path = _XE.Elements("TimeTable").ToList(0).Attribute(_Path)
            _TTDetailItem.Route = Path.Value.ToString

            ' Splits Time, taken as seconds. For example, 3725 gives hour 1, remainder 125, minute
            ' 2 and second 5; Fix truncates toward zero.
            Dim _tmpTime As Single = Fix(_TTDetailItem.Time / 3600)
            Dim _Minute As Single = _TTDetailItem.Time - (_tmpTime * 3600)
            Dim _tmpMinute As Single = Fix(_Minute / 60)
            Dim _Sekunde As Single = _TTDetailItem.Time - (_tmpTime * 3600) - (_tmpMinute * 60)
            _TTDetailItem.Stunde = _tmpTime
            _TTDetailItem.Minute = _tmpMinute
            _TTDetailItem.Sekunde = _Sekunde
            ' For 3725 this gives PosX = 1*60+60 = 120 and PosY = 2*60+60+5 = 185, so each hour
            ' shifts x by 60 and each minute shifts y by 60.
            _TTDetailItem.PosX = _tmpTime * 60 + 60
            _TTDetailItem.PosY = _tmpMinute * 60 + 60 + _Sekunde

            ' Passes in the current instance colour and stores the result back, so the colour
            ' keeps advancing across rows and across calls.
            Dim Farbe = FarbeFestlegen(255, 20, 50, Rot, Gruen, Blau)
            Me.Rot = Farbe(0)
            Me.Gruen = Farbe(1)
            Me.Blau = Farbe(2)

            _TTDetailItem.Rot = Farbe(0)
            _TTDetailItem.Gruen = Farbe(1)
            _TTDetailItem.Blau = Farbe(2)

            _TTDetailItem.Markiert = False
            _TTDetailItem.ZuLoeschen = False
            _TTDetailItem.BereitsGespeichert = True
            _TTDetailItem.Geloescht = False
            DS.TTDetails.Add(_TTDetailItem)

        Next
        DS.BereitsGespeichert = True
        DS.Geloescht = False
        DS.ZuLoeschen = False
        Return DS
    End Function

    ''' <summary>
    ''' Steps a counter over blue, green and red. Blue goes up by 1, wraps to 0 at _GrenzeBlau and
    ''' carries into green, which wraps at _GrenzeGruen and carries into red. Example: (0,19,49)
    ''' with limits 20 and 50 gives (1,0,0). Because the tests check equality, a value already past
    ''' its limit never wraps. The result is returned as the list [red, green, blue].
    ''' </summary>
    Public Function FarbeFestlegen(ByVal _GrenzeRot As Integer, ByVal _GrenzeGruen As Integer, ByVal _GrenzeBlau As Integer, ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer)
        Dim Farbe As New List(Of Integer)
        _Blau = _Blau + 1

        If _Blau = _GrenzeBlau Then
            _Blau = 0
            _Gruen = _Gruen + 1
        End If
        If _Gruen = _GrenzeGruen Then
            _Gruen = 0
            _Rot = _Rot + 1
        End If
        Farbe.Add(_Rot)
        Farbe.Add(_Gruen)
        Farbe.Add(_Blau)
        Return Farbe
    End Function
#End Region

End Class
