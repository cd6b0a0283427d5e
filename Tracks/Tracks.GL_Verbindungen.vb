' Reads, writes and deletes track and connection entries in an XML layout passed in as an
' XElement, always locating a track system by its position among the Gleissystem children rather
' than by an ID attribute. Connections are stored as Gleisverbindung children with four attributes
' and are read back into Daten_Verbindung objects. Their connection-point names are also turned
' into numbers through the Anschluesse table. Most methods catch every exception and fall back to
' False, 0 or Nothing. GL_Verbindung_Lesen and GO_Zaehlen have no Try, so their errors reach the
' caller.
Partial Public Class Tracks

    Public Function GL_Loeschen(ByVal _XE As XElement, ByVal _GleissystemID As Integer, ByVal _Index As Integer) As Boolean

        Dim _Erfolg As Boolean = False
        Try

            ' Both indexes are positions: the _Index-th Gleis inside the _GleissystemID-th
            ' Gleissystem. Any failure on the way, such as an out-of-range position, ends in the
            ' Catch and returns False.
            Dim _Test As XElement = _XE.Elements("Gleissystem") _
                                        (_GleissystemID).Elements("Gleis") _
                                        (_Index)
            _Test.Remove()

            _Erfolg = True

        Catch ex As Exception
            _Erfolg = False
        End Try

        Return _Erfolg
    End Function

    Public Function GL_System_Nr_holen(ByVal _XE As XElement, ByVal _ZuSuchen As Integer, ByVal _EEPVersion As String) As String

        Dim _Nr As String = Nothing
        Dim _ID As Integer

        Try
            ' _EEPVersion decides which attribute holds the system number. Below 11 it is
            ' GleissystemID, otherwise TrackSystemNumber.
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(0).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(0).@TrackSystemNumber
            End If
            ' The positions are checked in order, so when several match, the last matching
            ' position (up to 5) wins. If none matches, Nothing is returned.
            If _ID = _ZuSuchen Then
                _Nr = 0
            End If
        Catch
        End Try
        Try
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(1).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(1).@TrackSystemNumber
            End If
            If _ID = _ZuSuchen Then
                _Nr = 1
            End If
        Catch
        End Try
        Try
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(2).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(2).@TrackSystemNumber
            End If
            If _ID = _ZuSuchen Then
                _Nr = 2
            End If
        Catch
        End Try
        Try
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(3).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(3).@TrackSystemNumber
            End If
            If _ID = _ZuSuchen Then
                _Nr = 3
            End If
        Catch
        End Try
        Try
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(4).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(4).@TrackSystemNumber
            End If
            If _ID = _ZuSuchen Then
                _Nr = 4
            End If
        Catch
        End Try
        Try
            If _EEPVersion < 11 Then
                _ID = _XE.Elements("Gleissystem")(5).@GleissystemID
            Else
                _ID = _XE.Elements("Gleissystem")(5).@TrackSystemNumber
            End If
            If _ID = _ZuSuchen Then
                _Nr = 5
            End If
        Catch
        End Try

        Return _Nr

    End Function

    Public Function GL_Verbindung_Zaehlen(ByVal _XE As XElement, ByVal _GleisSystemID As Integer)

        Dim _Anzahl As Integer = 0

        Try

            ' Falls back to 0 if anything in this lookup throws.
            _Anzahl = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung").Count

        Catch ex As Exception

        End Try


        Return _Anzahl
    End Function

    ''' <summary>
    ''' The position in this array is the numeric connection point: "Anfang" is 0, "EndeAbzweig" is
    ''' 2.
    ''' </summary>
    Private Shared ReadOnly Anschluesse() As String = {"Anfang", "Ende", "EndeAbzweig", "EndeKoAbzweig"}

    Public Function GL_Verbindung_Lesen(ByVal _XE As XElement, ByVal _GleisSystemID As Integer, ByVal _Index As Integer)

        Dim _Verbindung As New Daten_Verbindung

        _Verbindung.GLVIndex = _Index
        _Verbindung.GleisID1 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_Index).@GleisID1
        _Verbindung.Anschluss1 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_Index).@Anschluss1
        _Verbindung.GleisID2 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_Index).@GleisID2
        _Verbindung.Anschluss2 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_Index).@Anschluss2
        ' A name not in Anschluesse gives -1 from Array.IndexOf.
        _Verbindung.GleisAnschluss1 = Array.IndexOf(Anschluesse, _Verbindung.Anschluss1)
        _Verbindung.GleisAnschluss2 = Array.IndexOf(Anschluesse, _Verbindung.Anschluss2)
        ' für Vererbung
        _Verbindung.SystemID = _GleisSystemID + 1 ' die Unterschiede.ClassName ergibt. Mit 1 funktioniert es hier, da es nur noch 2 System gibt.


        Return _Verbindung

    End Function

    Public Function GL_Verbindung_Schreiben(ByVal _XE As XElement, ByVal _Liste As Object, ByVal _GleisSystemID As Integer) As Integer

        Dim _Erfolg As Boolean = False

        Try


            ' The count taken before adding is the index of the new element: with 3 existing
            ' connections, the new one is at index 3.
            Dim _ID As Integer = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung").Count


            _XE.Elements("Gleissystem")(_GleisSystemID).Add(New XElement("Gleisverbindung"))

            ' _Liste is late-bound, so it must expose GleisID1, Anschluss1, GleisID2 and
            ' Anschluss2.
            _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_ID).Add(New XAttribute("GleisID1", _Liste.GleisID1))
            _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_ID).Add(New XAttribute("Anschluss1", _Liste.Anschluss1))
            _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_ID).Add(New XAttribute("GleisID2", _Liste.GleisID2))
            _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleisverbindung")(_ID).Add(New XAttribute("Anschluss2", _Liste.Anschluss2))

            _Erfolg = True

        Catch ex As Exception
            _Erfolg = False
        End Try


        ' The function is declared As Integer, so True comes back as -1 and False as 0.
        Return _Erfolg
    End Function

    Public Sub GL_SignalData_Pruefen(ByVal _Liste As Object, ByVal AlteNummer As Integer, ByVal NeueNummer As Integer)

        ' Late-bound items must have a SignalData member. Every item equal to AlteNummer is
        ' changed in place, so with AlteNummer 5 and NeueNummer 7, each 5 becomes 7.
        For Each _Daten As Object In _Liste

            If _Daten.SignalData = AlteNummer Then
                _Daten.SignalData = NeueNummer
            End If

        Next

    End Sub

    Public Function GO_Zaehlen(ByVal _XE As XElement, ByVal _Index_GO As Integer)

        ' nur für Gebäudesammlung. Nicht Gebäudesammlung_Info.
        Dim _Anzahl As Integer = _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile").Count


        Return _Anzahl
    End Function


End Class
