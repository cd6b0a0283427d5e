' Places signal geometry for the Tracks class. For each signal whose Markiert flag matches, one
' routine finds where its stop lies, which is wirkungsdistanz less StopAt away from the signal. It
' writes two points for that stop into SX3/SY3 and SX4/SY4, walking on through following tracks
' when the stop falls off the signal's own track. A second routine writes the pole points SX1/SY1
' and SX2/SY2 at the signal's own position. Both routines start from a track's PosX/PosY shifted
' along its normal, add a straight run along DirX/DirY or a circular chord on a curved track, then
' divide by 100 and negate Y. The file also reads track styles from the Models.db SQLite
' catalogue, steps a three-place counter and counts Gleis elements in one XML track system.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Xml.Linq


Imports System.Math


Partial Public Class Tracks

    ''' <summary>
    ''' Writes the stop points SX3, SY3, SX4 and SY4 of each signal whose Markiert equals _Markiert,
    ''' changing the signal objects in place and only reading the lists. It first finds the signal's
    ''' own track and works out abstand, how far the stop lies beyond that track. When abstand is
    ''' zero or less, the stop is placed on the own track. Otherwise the walk below subtracts the
    ''' lengths of following tracks until the stop falls inside one, then places it there.
    ''' </summary>
    Public Sub Signal_Berechnen_H_Abstand(ByVal _Liste_Signale As List(Of Daten_Signal), _
                                            ByVal _Liste_Splines As List(Of Daten_Gleis), _
                                            ByVal _Markiert As Boolean)
        ' Berechnen des Abstandes von Gleisende bis Stephalt
        ' Wenn Stephalt zwischen Gleisanfang und Gleisende liegt, anders rechnen 

        Dim _Ziel_Richtung As Integer = 0
        ' _Ziel_Richtung is the connection value the walk follows, first taken from the own track
        ' and then from each walked track. _Ziel gets the ID of the track where the walk stops and
        ' is read only once a direction has been found.
        Dim _Ziel As Integer = 0

        ' These values are declared outside the signal loop. abstand and _Richtung__Fahrt_Gegen
        ' start afresh for each signal, so one without a matching track is placed on its own track
        ' and one whose walk ends at the cap gets no stop points from the signal before.
        Dim abstand As Single = 0

        Dim _Test_Wert As Boolean = True
        Dim _Test_1_0 As Boolean = True
        ' Counts passes of the walk and is reset for each signal that walks, so the cap of 100
        ' passes applies per signal.
        Dim _Endlos_Sperre As Integer

        ' ID of the track the walk currently stands on; a follow track whose Anfang equals this ID
        ' is entered in the "Fahrt" direction.
        Dim _Gleis_ID As Integer = 0

        ' Offset of the stop into the target track, measured from the end at which the walk
        ' entered it; it is the abstand left before that track's length was subtracted.
        Dim _Signal_Position As Single = 0

        ' Set only when the walk reaches the stop, and only to "Fahrt" or "Gegenfahrt"; the two
        ' placement blocks below test exactly these strings.
        Dim _Richtung__Fahrt_Gegen As String = ""

        ' Wenn das Signal im Zwischenraum steht, wo nur Anfang = Null läuft, -> FAHRT = Ende = Null , wenn falsch rum auf gleis, ists GEGENFAHRT

        ' Alle Signale durchsuchen

        For Each _Signale In (From alleSignale As Daten_Signal In _Liste_Signale Where alleSignale.Markiert = _Markiert Select alleSignale)
            abstand = 0
            _Richtung__Fahrt_Gegen = ""

            ' Gleis finden
            For Each _Gleise In (From gl In _Liste_Splines Where gl.Markiert = _Markiert Select gl)
                ' Nachsehen, ob das Gleis, des Signals in der Liste der Gleise ist.
                If _Signale.GleisID = _Gleise.GleisID And _Gleise.GleisSystemID = _Signale.GleisSystem Then
                    ' ParaOderAnti 1 marks an anti signal, whose stop lies wirkungsdistanz less
                    ' StopAt ahead of Position towards the track end. Laenge - Position is the
                    ' room left to that end, so abstand is how far the stop lies past it. Example:
                    ' Laenge 1000, Position 900, wirkungsdistanz 300, StopAt 50 gives 300 - 50 -
                    ' 100 = 150 past the end.
                    If _Signale.ParaOderAnti = 1 Then
                        ' Anti
                        If (_Gleise.Fahrt = 0) Then
                            _Test_1_0 = False
                        End If
                        abstand = _Signale.wirkungsdistanz - _Signale.StopAt _
                                - (_Gleise.Laenge - _Signale.Position)
                        ' For an anti signal the walk starts from this track's Fahrt value; the
                        ' walk query matches tracks whose Fahrt equals it.
                        _Ziel_Richtung = _Gleise.Fahrt
                        _Gleis_ID = _Gleise.GleisID

                    Else
                        ' Parallel
                        If (_Gleise.Anfang = 0) Then
                            _Test_1_0 = False
                        End If
                        ' For a parallel signal the stop lies behind Position towards the track
                        ' start, so abstand is how far it lies before the start. Example: Position
                        ' 200, wirkungsdistanz 500, StopAt 100 gives 200, and the walk starts from
                        ' this track's Anfang value.
                        abstand = _Signale.wirkungsdistanz - _Signale.StopAt _
                                - _Signale.Position
                        _Ziel_Richtung = _Gleise.Anfang
                        _Gleis_ID = _Gleise.GleisID


                    End If
                    ' Only the first matching track is used for a signal.
                    Exit For
                End If
            Next

            ' An abstand of exactly 0 puts the stop exactly at the track start for a parallel
            ' signal, or at the track end for an anti signal.
            If abstand <= 0 Then
                ' Der Halt liegt auf dem Gleis des Signals
                _Test_Wert = True
            Else
                ' Der Halt liegt auf einem folgenden Gleis
                _Test_Wert = False
            End If

            If _Test_Wert = True Then

                ' Unlike the search above, this query does not filter on Markiert. Every track
                ' with the signal's ID and system therefore writes the points, and the last one
                ' processed wins.
                For Each _Gleise In (From gl As Daten_Gleis In _Liste_Splines _
                                Where gl.GleisID = _Signale.GleisID And gl.GleisSystemID = _Signale.GleisSystem _
                                Select gl)

                    ' Parallele Signale
                    If _Signale.ParaOderAnti = 0 Then

                        ' _a2/_b2 is the track start shifted Hofs/2 along the normal, and _a1/_b1
                        ' the start shifted by 1 along it.
                        Dim _a2 As Double = _Gleise.PosX + (_Signale.Hofs / 2 * _Gleise.NorX)
                        Dim _b2 As Double = _Gleise.PosY + (_Signale.Hofs / 2 * _Gleise.NorY)

                        Dim _a1 As Double = _Gleise.PosX + (1 * _Gleise.NorX)
                        Dim _b1 As Double = _Gleise.PosY + (1 * _Gleise.NorY)


                        ' Distance of the stop from the track start: back from Position by
                        ' wirkungsdistanz, forward again by StopAt. Since abstand <= 0 here, it is
                        ' never negative; with Position 800, wirkungsdistanz 500 and StopAt 100 it
                        ' is 400.
                        Dim _dxp1 As Single = _Signale.Position - _Signale.wirkungsdistanz + _Signale.StopAt

                        ' Straight track: the start point plus _dxp1 along DirX/DirY. Example with
                        ' PosX 1000, PosY 500, Dir (1,0), Nor (0,1), Hofs 300 and _dxp1 400: SX3 =
                        ' 14, SY3 = -6.5, SX4 = 14, SY4 = -5.01.
                        If _Gleise.Kruemmung = 0 Then
                            ' gerade Strecke
                            _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                            _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                            _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                            _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1


                        Else

                            ' Curved track: the arc angle is Kruemmung times the distance, and
                            ' _dxp1 divided by the angle is the radius 1/Kruemmung. The point lies
                            ' along a chord of length 2 * radius * sin(angle/2), in the direction
                            ' DirX/DirY turned by half the angle. For SX3 the radius is reduced by
                            ' Hofs/2. Example: Kruemmung 0.001 and _dxp1 400 give angle 0.4,
                            ' radius 1000 and a chord of about 397.3.
                            Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                            Dim _a As Single = (_dxp1 / _Break_Curve) - _Signale.Hofs / 2
                            Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                            ' The direction is turned by the usual rotation, x*cos - y*sin and
                            ' y*cos + x*sin, by half the arc angle.
                            _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _a2) / 100)
                            _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _b2) / 100) * -1

                            ' SX4 uses the plain radius together with the 1-unit normal offset.
                            Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                            Dim _a_1 As Single = (_dxp1 / _Break_Curve1)
                            Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                            _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a1) / 100)
                            _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b1) / 100) * -1


                        End If

                    End If

                    ' Andersrum fahrendes Signal
                    If _Signale.ParaOderAnti = 1 Then
                        ' Position des Haltes: _Signale.Position + _Signale.wirkungsdistanz - _Signale.StopAt

                        Dim _a2 As Double = _Gleise.PosX - (_Signale.Hofs / 2 * _Gleise.NorX)
                        ' Anti signals subtract the normal offsets, placing the points on the
                        ' other side of the track from parallel signals.
                        Dim _b2 As Double = _Gleise.PosY - (_Signale.Hofs / 2 * _Gleise.NorY)

                        Dim _a1 As Double = _Gleise.PosX - (1 * _Gleise.NorX)
                        Dim _b1 As Double = _Gleise.PosY - (1 * _Gleise.NorY)

                        ' Distance of the stop from the track start for an anti signal. Because
                        ' abstand <= 0 here, it never exceeds Laenge; a case like Position 900,
                        ' wirkungsdistanz 300, StopAt 50 on a 1000 track would already have
                        ' walked.
                        Dim _dxp1 As Single = _Signale.Position + _Signale.wirkungsdistanz - _Signale.StopAt

                        ' Angle and radius are computed before the straight/curved test, and are
                        ' used only on a curved track.
                        Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                        Dim _a As Single = (_dxp1 / _Break_Curve)

                        If _Gleise.Kruemmung = 0 Then
                            ' gerade Strecke
                            _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                            _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                            _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                            _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1

                        Else
                            ' On a curve, SX3 uses the plain radius with the 1-unit offset. SX4
                            ' uses the radius enlarged by Hofs/2 with the Hofs/2 offset.
                            Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                            _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _a1) / 100)
                            _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _b1) / 100) * -1

                            Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                            Dim _a_1 As Single = (_dxp1 / _Break_Curve1) + _Signale.Hofs / 2
                            Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                            _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a2) / 100)
                            _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b2) / 100) * -1

                        End If

                    End If

                Next

            Else
                ' Signal suchen: den folgenden Gleisen nachgehen, bis der Halt erreicht ist
                Dim _Richtung As String = ""
                _Endlos_Sperre = 0

                ' Each pass scans tracks whose Fahrt equals _Ziel_Richtung. For each, the first
                ' track of the signal's system touching that value decides the direction; the
                ' scanned track then becomes _Gleis_ID and its length comes off abstand. Example:
                ' abstand 250 with lengths 200 and then 100 leaves 50, then -50, so the stop lies
                ' 50 into the second track.
                Do
                    ' These queries are lazy, and their Where clauses read _Ziel_Richtung as each
                    ' item is tested. Changing it inside the loop therefore changes which later
                    ' tracks match in the same pass. This outer query filters on neither system
                    ' nor Markiert.
                    For Each _Gleis In (From gl As Daten_Gleis In _Liste_Splines _
                                    Where gl.Fahrt = _Ziel_Richtung _
                                    Select gl)

                        For Each _Folge_Gleis In (From gl As Daten_Gleis In _Liste_Splines _
                                    Where gl.GleisSystemID = _Signale.GleisSystem And (gl.Anfang = _Ziel_Richtung Or gl.Fahrt = _Ziel_Richtung) _
                                    Select gl)

                            ' The direction is "Fahrt" when the follow track starts at the current
                            ' track ID, otherwise "Gegenfahrt". Because of the Exit For below,
                            ' only the first follow track is looked at.
                            If _Folge_Gleis.Anfang = _Gleis_ID Then
                                _Richtung = "Fahrt"
                            Else
                                _Richtung = "Gegenfahrt"
                            End If

                            ' Kept so that when this track overshoots, the distance left before it
                            ' becomes the stop's offset into the track.
                            Dim _Abstand_Vorher As Single = abstand

                            If _Richtung = "Fahrt" Then
                                _Ziel_Richtung = _Gleis.Fahrt
                            Else
                                _Ziel_Richtung = _Gleis.Anfang
                            End If
                            _Gleis_ID = _Gleis.GleisID

                            abstand = CSng(abstand - _Gleis.Laenge)

                            If abstand <= 0 Then
                                _Signal_Position = _Abstand_Vorher
                                _Ziel = _Gleis.GleisID
                                _Richtung__Fahrt_Gegen = _Richtung
                                Exit Do
                            End If
                            Exit For
                        Next
                    Next

                    _Endlos_Sperre += 1
                    ' Stops the walk after 100 passes. If the stop was not reached by then,
                    ' _Richtung__Fahrt_Gegen stays empty and this signal gets no stop points.
                    If _Endlos_Sperre = 100 Then
                        Exit Do
                    End If
                Loop

                ' Halt liegt in Fahrtrichtung des gefundenen Gleises
                If _Richtung__Fahrt_Gegen = "Fahrt" Then

                    ' Places the stop on the track where the walk ended, measuring
                    ' _Signal_Position from that track's start. Here, for parallel signals, SX3
                    ' takes the 1-unit offset and SX4 the Hofs/2 offset.
                    For Each _Gleise In (From gl As Daten_Gleis In _Liste_Splines _
                                    Where gl.GleisID = _Ziel And gl.GleisSystemID = _Signale.GleisSystem _
                                    Select gl)

                        If _Signale.ParaOderAnti = 0 Then

                            Dim _a2 As Double = _Gleise.PosX + (_Signale.Hofs / 2 * _Gleise.NorX)
                            Dim _b2 As Double = _Gleise.PosY + (_Signale.Hofs / 2 * _Gleise.NorY)

                            Dim _a1 As Double = _Gleise.PosX + (1 * _Gleise.NorX)
                            Dim _b1 As Double = _Gleise.PosY + (1 * _Gleise.NorY)

                            Dim _dxp1 As Single = _Signal_Position

                            Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                            ' As in the anti block above, the radius is computed before the
                            ' straight test.
                            Dim _a As Single = (_dxp1 / _Break_Curve)

                            If _Gleise.Kruemmung = 0 Then
                                ' gerade Strecke
                                _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                                _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1

                                _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                                _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                            Else
                                Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                                _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _a1) / 100)
                                _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _b1) / 100) * -1

                                Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                ' On a curve, SX4 uses radius 1/Kruemmung less Hofs/2, paired with
                                ' the Hofs/2 offset.
                                Dim _a_1 As Single = (_dxp1 / _Break_Curve1) - _Signale.Hofs / 2
                                Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                                _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a2) / 100)
                                _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b2) / 100) * -1

                            End If

                        End If

                        ' Anti signals on the target track subtract the normal offsets; on a
                        ' curve, SX4 uses radius 1/Kruemmung plus Hofs/2.
                        If _Signale.ParaOderAnti = 1 Then

                            Dim _a2 As Double = _Gleise.PosX - (_Signale.Hofs / 2 * _Gleise.NorX)
                            Dim _b2 As Double = _Gleise.PosY - (_Signale.Hofs / 2 * _Gleise.NorY)

                            Dim _a1 As Double = _Gleise.PosX - (1 * _Gleise.NorX)
                            Dim _b1 As Double = _Gleise.PosY - (1 * _Gleise.NorY)

                            Dim _dxp1 As Single = _Signal_Position

                            If _Gleise.Kruemmung = 0 Then
                                ' gerade Strecke
                                _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                                _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                                _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                                _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1

                            Else
                                Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a As Single = (_dxp1 / _Break_Curve)
                                Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                                _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _a1) / 100)
                                _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _b1) / 100) * -1

                                Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a_1 As Single = (_dxp1 / _Break_Curve1) + _Signale.Hofs / 2
                                Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                                _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a2) / 100)
                                _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b2) / 100) * -1

                            End If

                        End If

                    Next

                End If

                ' Halt liegt gegen die Fahrtrichtung des gefundenen Gleises
                If _Richtung__Fahrt_Gegen = "Gegenfahrt" Then

                    ' Gegenfahrt means the walk entered this track at its end, so the stop's
                    ' distance from the start is Laenge less _Signal_Position. Example: Laenge 300
                    ' and _Signal_Position 50 give 250.
                    For Each _Gleise In (From gl As Daten_Gleis In _Liste_Splines _
                                    Where gl.GleisID = _Ziel And gl.GleisSystemID = _Signale.GleisSystem _
                                    Select gl)

                        If _Signale.ParaOderAnti = 0 Then

                            Dim _a2 As Double = _Gleise.PosX + (_Signale.Hofs / 2 * _Gleise.NorX)
                            Dim _b2 As Double = _Gleise.PosY + (_Signale.Hofs / 2 * _Gleise.NorY)

                            Dim _a1 As Double = _Gleise.PosX + (1 * _Gleise.NorX)
                            Dim _b1 As Double = _Gleise.PosY + (1 * _Gleise.NorY)

                            Dim _dxp1 As Single = CSng(_Gleise.Laenge - _Signal_Position)

                            If _Gleise.Kruemmung = 0 Then
                                ' gerade Strecke
                                _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                                _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                                _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                                _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1

                            Else
                                Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a As Single = (_dxp1 / _Break_Curve)
                                Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                                _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _a1) / 100)
                                _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _b1) / 100) * -1

                                Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a_1 As Single = (_dxp1 / _Break_Curve1) - _Signale.Hofs / 2
                                Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                                _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a2) / 100)
                                _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b2) / 100) * -1

                            End If

                        End If

                        ' In this case anti signals also add the normal offsets, as parallel ones
                        ' do. In straight placement SX3 takes the 1-unit offset and SX4 the Hofs/2
                        ' offset.
                        If _Signale.ParaOderAnti = 1 Then

                            Dim _a1 As Double = _Gleise.PosX + (1 * _Gleise.NorX)
                            Dim _b1 As Double = _Gleise.PosY + (1 * _Gleise.NorY)

                            Dim _a2 As Double = _Gleise.PosX + (_Signale.Hofs / 2 * _Gleise.NorX)
                            Dim _b2 As Double = _Gleise.PosY + (_Signale.Hofs / 2 * _Gleise.NorY)

                            Dim _dxp1 As Single = CSng(_Gleise.Laenge - _Signal_Position)

                            If _Gleise.Kruemmung = 0 Then
                                ' gerade Strecke
                                _Signale.SX3 = CSng(((_Gleise.DirX * _dxp1 + _a1) / 100))
                                _Signale.SY3 = CSng(((_Gleise.DirY * _dxp1 + _b1) / 100)) * -1

                                _Signale.SX4 = CSng(((_Gleise.DirX * _dxp1 + _a2) / 100))
                                _Signale.SY4 = CSng(((_Gleise.DirY * _dxp1 + _b2) / 100)) * -1

                            Else
                                Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a As Single = (_dxp1 / _Break_Curve)
                                Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                                _Signale.SX3 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _a1) / 100)
                                _Signale.SY3 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve / 2)) * _b + _b1) / 100) * -1

                                Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _dxp1))
                                Dim _a_1 As Single = (_dxp1 / _Break_Curve1) - _Signale.Hofs / 2
                                Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                                _Signale.SX4 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _a2) / 100)
                                _Signale.SY4 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                        Math.Sin(_Break_Curve1 / 2)) * _b_1 + _b2) / 100) * -1

                            End If

                        End If

                    Next

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Berechnet für das Signal die notwendigen Daten des Signals
    ''' </summary>
    ''' <param name="_Liste_Signale">aktuelle Liste der Signale</param>
    ''' <param name="_Liste_Splines">aktuelle Liste der Gleissplines</param>
    ''' <param name="_Markiert">Zeigt an, ob Daten nur bei markierte Objekte angewendet werden soll</param>
    ''' <remarks></remarks>
    Public Sub Signal_Berechnen_FS_Signal(ByVal _Liste_Signale As List(Of Daten_Signal), _
                                                        ByVal _Liste_Splines As List(Of Daten_Gleis), _
                                                        ByVal _Markiert As Boolean)

        ' These values are reused across signals and tracks; each branch sets them before reading
        ' them.
        Dim _SignalPositionA As Single
        Dim _SX1, _SX2, _SY1, _SY2 As Double

        'Für alle Signale, die sich im FS befinden
        ' Alle FS - Signale finden
        For Each _Signale In (From alleSignale As Daten_Signal In _Liste_Signale _
                              Where alleSignale.Markiert = _Markiert Select alleSignale)

            ' The pole stands on the signal's own track, among the tracks selected by _Markiert.
            For Each _Gleise In (From _GleisSplines In _Liste_Splines _
                                 Where _GleisSplines.Markiert = _Markiert And _GleisSplines.GleisID = _Signale.GleisID And _GleisSplines.GleisSystemID = _Signale.GleisSystem _
                                 Select _GleisSplines)

                ' Signals whose SG_Typ is "SG" get no pole points, and their SX1 to SY2 keep
                ' whatever values they had.
                If _Signale.SG_Typ = "SG" Then
                Else
                    ' Fahrtrichtung ermitteln
                    If _Signale.ParaOderAnti = 0 Then
                        ' Versatz muss auf die Normale umgerechnet werden
                        _SX1 = _Gleise.PosX + (1 * _Gleise.NorX)
                        _SY1 = _Gleise.PosY + (1 * _Gleise.NorY)
                        ' Position +Höhe des Peiles
                        _SX2 = _Gleise.PosX + (240 * _Gleise.NorX)
                        ' The foot point is the start shifted 1 along the normal and the top point
                        ' the start shifted 240; both are then carried to the signal's Position.
                        _SY2 = _Gleise.PosY + (240 * _Gleise.NorY)
                        ' Position auf der Strecke ermitteln einem startnullpunkt
                        _SignalPositionA = _Signale.Position
                        ' Straight track: both points move Position along DirX/DirY. Example:
                        ' start (0,0), Dir (0,1), Nor (-1,0), Position 500 gives SX1 -0.01, SY1
                        ' -5, SX2 -2.4, SY2 -5.
                        If _Gleise.Kruemmung = 0 Then

                            _Signale.SX1 = CSng(((_Gleise.DirX * _SignalPositionA + _SX1) / 100))
                            _Signale.SY1 = CSng(((_Gleise.DirY * _SignalPositionA + _SY1) / 100)) * -1

                            _Signale.SX2 = CSng(((_Gleise.DirX * _SignalPositionA + _SX2) / 100))
                            _Signale.SY2 = CSng(((_Gleise.DirY * _SignalPositionA + _SY2) / 100)) * -1
                        Else
                            ' gekrümmt
                            Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _SignalPositionA))
                            ' Curved track: same chord rule as the stop points, with angle
                            ' Kruemmung * Position and radius 1/Kruemmung for the foot point.
                            Dim _a As Single = (_SignalPositionA / _Break_Curve)
                            Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                            _Signale.SX1 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _SX1) / 100)
                            _Signale.SY1 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _SY1) / 100) * -1
                            Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _SignalPositionA))
                            ' The top point uses radius 1/Kruemmung less 240, paired with its 240
                            ' normal offset.
                            Dim _a_1 As Single = (_SignalPositionA / _Break_Curve1) - 240
                            Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                            _Signale.SX2 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _SX2) / 100)
                            _Signale.SY2 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _SY2) / 100) * -1

                        End If

                    End If

                    ' Anti signals subtract the normal offsets, so the pole stands on the other
                    ' side; on a curve, the top point's radius is 1/Kruemmung plus 240.
                    If _Signale.ParaOderAnti = 1 Then
                        ' Versatz muss auf die Normale umgerechnet werden
                        _SX1 = _Gleise.PosX - (1 * _Gleise.NorX)
                        _SY1 = _Gleise.PosY - (1 * _Gleise.NorY)
                        ' Position + Höhe des Peiles
                        _SX2 = _Gleise.PosX - (240 * _Gleise.NorX)
                        _SY2 = _Gleise.PosY - (240 * _Gleise.NorY)
                        ' Position auf der Strecke von einem Startnullpunkt
                        _SignalPositionA = _Signale.Position

                        Dim _Break_Curve As Single = CSng((_Gleise.Kruemmung * _SignalPositionA))
                        Dim _a As Single = (_SignalPositionA / _Break_Curve)

                        If _Gleise.Kruemmung = 0 Then

                            _Signale.SX1 = CSng(((_Gleise.DirX * _SignalPositionA + _SX1) / 100))
                            _Signale.SY1 = CSng(((_Gleise.DirY * _SignalPositionA + _SY1) / 100)) * -1

                            _Signale.SX2 = CSng(((_Gleise.DirX * _SignalPositionA + _SX2) / 100))
                            _Signale.SY2 = CSng(((_Gleise.DirY * _SignalPositionA + _SY2) / 100)) * -1
                        Else
                            ' gekrümmt
                            Dim _b As Single = CSng((2 * _a * Math.Sin(_Break_Curve / 2)))

                            _Signale.SX1 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _SX1) / 100)
                            _Signale.SY1 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve / 2)) * _b + _SY1) / 100) * -1

                            Dim _Break_Curve1 As Single = CSng((_Gleise.Kruemmung * _SignalPositionA))
                            Dim _a_1 As Single = (_SignalPositionA / _Break_Curve1) + 240
                            Dim _b_1 As Single = CSng((2 * _a_1 * Math.Sin(_Break_Curve1 / 2)))

                            _Signale.SX2 = CSng(((_Gleise.DirX * Math.Cos(_Break_Curve1 / 2) - _Gleise.DirY * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _SX2) / 100)
                            _Signale.SY2 = CSng(((_Gleise.DirY * Math.Cos(_Break_Curve1 / 2) + _Gleise.DirX * _
                                    Math.Sin(_Break_Curve1 / 2)) * _b_1 + _SY2) / 100) * -1

                        End If

                    End If

                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' The track styles of the EEP installation in _EEPpfad: the rows of group 9 in its model
    ''' catalogue Models.db, read by column position like Form1_Load does. There is no As clause,
    ''' so callers receive it as Object.
    ''' </summary>
    Public Function ListeStileErstellen(ByVal _EEPpfad As String)

        Dim _ListeStile As New List(Of Daten_Stile)
        ' The path is joined with a forward slash. Any exception from Open, the query or reading
        ' leaves the method before db.Close runs.
        Dim db As New SQLite.SQLiteConnection("Data Source=" & _EEPpfad & "/Resourcen/categories/Models.db")
        db.Open()
        Dim dc As SQLite.SQLiteCommand = db.CreateCommand()
        dc.CommandText = "SELECT * FROM Models WHERE dwGrp = @Gruppe"
        ' The group number goes in as a query parameter, not as part of the SQL text.
        dc.Parameters.AddWithValue("@Gruppe", 9)
        Dim dr As SQLite.SQLiteDataReader = dc.ExecuteReader()
        While dr.Read()
            ' Column 1 becomes Name, and column 2, upper-cased with UCase, becomes gsbName; rows
            ' are added in the order the reader returns them.
            _ListeStile.Add(New Daten_Stile With {.Name = dr.Item(1), .gsbName = UCase(dr.Item(2))})
        End While
        db.Close()

        Return _ListeStile
    End Function


    ''' <summary>
    ''' Steps a three-place counter by one, like an odometer. Place 2 counts up to its limit in
    ''' _GrenzWerte, then resets to its start in _UrsprungsWerte while place 1 goes up by one; place
    ''' 1 carries into place 0 the same way, and place 0 has no limit. Each array needs at least
    ''' three items. The input is copied and left unchanged, and the Integer array comes back as
    ''' Object. Example: current (0,5,9), start (0,0,0), limits (255,5,9) gives (1,0,0).
    ''' </summary>
    Public Function FarbWerteErmitteln(ByVal _AktuelleWerte() As Integer, _
                                    ByVal _UrsprungsWerte() As Integer, _
                                    ByVal _GrenzWerte() As Integer)

        Dim _NeueWerte(2) As Integer
        _NeueWerte(0) = _AktuelleWerte(0)
        _NeueWerte(1) = _AktuelleWerte(1)
        _NeueWerte(2) = _AktuelleWerte(2)

        ' Place 2 carries only when it equals its limit. A value that is already above the limit
        ' keeps counting up.
        If _AktuelleWerte(2) = _GrenzWerte(2) Then
            _NeueWerte(1) += 1
            _NeueWerte(2) = _UrsprungsWerte(2)
        Else
            _NeueWerte(2) += 1
        End If

        ' Place 1 is tested after the carry, so it runs up to and including its limit before
        ' wrapping to its start.
        If _NeueWerte(1) > _GrenzWerte(1) Then
            _NeueWerte(0) += 1
            _NeueWerte(1) = _UrsprungsWerte(1)
        End If

        Return _NeueWerte
    End Function

    ''' <summary>
    ''' Counts the Gleis children of the Gleissystem element at zero-based position _GleisSystemID
    ''' under XE, returned as Object. Any exception, such as a position past the last system or a
    ''' null XE, is swallowed and gives 0, so 0 also stands for a missing system.
    ''' </summary>
    Public Function GL_Zaehlen(ByVal XE As XElement, ByVal _GleisSystemID As Integer)
        Dim _AnzahlMarkierteGleisenGL As Integer = 0
        Try
            _AnzahlMarkierteGleisenGL = XE.Elements("Gleissystem")(_GleisSystemID). _
                        Elements("Gleis").Count
        Catch ex As Exception

        End Try

        Return _AnzahlMarkierteGleisenGL

    End Function

End Class
