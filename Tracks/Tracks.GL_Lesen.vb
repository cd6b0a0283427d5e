' Builds one Daten_Gleis record for a single track piece from a layout XML tree, picking the Gleis
' element by the position of its Gleissystem and its own position within it. Attribute strings are
' copied with their decimal point swapped for the current culture's separator, so numeric fields
' convert correctly. Drawing geometry is then derived: for curved pieces a bounding square of the
' circle, a start angle, a sweep and the end point; for straight pieces only the end point.
' Neighbour GleisIDs come from the _GLV connection list, matched on this piece's GleisID and
' connector number 0 to 3, and _Modelle supplies the German style name.
Partial Public Class Tracks

    ''' <summary>
    ''' _GleisSystemID and _Index are zero-based positions of the Gleissystem and Gleis elements,
    ''' not ID attributes. The colour values are stored unchanged. The input lists are only queried.
    ''' With _kurzeVersion True only gsbname is filled and every other field keeps what a new
    ''' Daten_Gleis holds.
    ''' </summary>
    Function GL_Lesen(_GleisSystemID As Integer,
                    _Index As Integer,
                    _XE As XElement,
                    _Rot As Integer,
                    _Gruen As Integer,
                    _Blau As Integer,
                    _Modelle As List(Of Daten_Alle_Modelle),
                    _GLV As List(Of Daten_Verbindung),
                    _kurzeVersion As Boolean)

        Dim _Gleis As New Daten_Gleis, _GleisSystem As Integer, _Str As String, _Anz_Rampengleise As Integer
        ' Formatting zero with one decimal gives "0.0" or "0,0" depending on the current culture,
        ' and the character at position 1 is that culture's separator; under a comma culture "1.5"
        ' is rewritten to "1,5" before it is converted into a numeric field.
        Dim MeinDezimalzeichen As Char = String.Format("{0:0.0}", 0)(1) '  Stellt fest, ob Komma als Punkt oder als Komma gespeichert wird

        ' This read sits before and outside the Try below, so a failure here reaches the caller
        ' instead of being swallowed.
        _Gleis.gsbname = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@gsbname

        ' The full read is skipped when only the name is wanted, so no geometry or neighbour links
        ' are computed in that case.
        If _kurzeVersion = False Then
            _Gleis.AnzeigeFilter = True
            _Gleis.BereitsGeloscht = False

            ' Positions 0 to 5 map to system numbers 1 to 6, e.g. position 3 gives 4; any other
            ' position leaves 0.
            _GleisSystem = 0
            If _GleisSystemID = 0 Then _GleisSystem = 1
            If _GleisSystemID = 1 Then _GleisSystem = 2
            If _GleisSystemID = 2 Then _GleisSystem = 3
            If _GleisSystemID = 3 Then _GleisSystem = 4
            If _GleisSystemID = 4 Then _GleisSystem = 5
            If _GleisSystemID = 5 Then _GleisSystem = 6

            ' Any failing read or conversion jumps straight to the empty Catch, so fields before
            ' the failure keep their values and all later ones in this block stay unset. The
            ' geometry and neighbour code below still runs on whatever was read.
            Try
                _Gleis.Rot = _Rot
                _Gleis.Gruen = _Gruen
                _Gleis.Blau = _Blau
                _Gleis.Status = 0
                _Gleis.Loeschen = False
                _Gleis.Markiert = False
                _Gleis.Markiert_FS = False
                _Gleis.Markiert_KP = False
                _Gleis.GleisSystemID = _GleisSystem
                _Gleis.SystemID = _GleisSystemID  ' Die SystemID ist nur fuer Kontaktpunkte wichtig, für alle anderen Gleise ist die _GleisSystem wichtig...
                _Gleis.TrackSystemNumber = _XE.Elements("Gleissystem")(_GleisSystemID).@TrackSystemNumber
                _Gleis.type = _XE.Elements("Gleissystem")(_GleisSystemID).@type
                ' GleisID is the key used later to find this piece's entries in the connection
                ' list.
                _Gleis.GleisID = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@GleisID
                _Gleis.Index = _Index
                _Gleis.clsid = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@clsid
                _Gleis.data = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@data
                _Gleis.scale = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@scale, ".", MeinDezimalzeichen)
                _Gleis.ElectSideS = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@ElectSideS, ".", MeinDezimalzeichen)
                _Gleis.ElectSideE = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@ElectSideE, ".", MeinDezimalzeichen)
                _Gleis.weichenstellung = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@weichenstellung
                _Gleis.SignalData = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@SignalData
                _Gleis.NextSigFn1 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NextSigFn1
                _Gleis.NextSigFn2 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NextSigFn2
                _Gleis.NextSigFn3 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NextSigFn3
                _Gleis.NextSigFn4 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NextSigFn4
                _Gleis.NextSigFn5 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NextSigFn5
                _Gleis.Mode = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@Mode

                _Gleis.stil = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@stil
                ' Only Name_GER of the matches is used; the projection into new Daten_Alle_Modelle
                ' objects does not change which models match the style ID.
                Dim E1 = (From Data In _Modelle Where Data.ID = _Gleis.stil).Select(Function(t) New Daten_Alle_Modelle() With {.ID = t.ID,
                                                                                                                               .Name_GER = t.Name_GER,
                                                                                                                               .Name_ENG = t.Name_ENG,
                                                                                                                               .Dateiname = t.Dateiname,
                                                                                                                               .Bildname = t.Bildname,
                                                                                                                               .breite = t.breite,
                                                                                                                               .hoehe = t.hoehe})
                ' If several models share the ID the last one's name stands, and with no match
                ' NameStil stays unset.
                For Each E1_Eintrag In E1
                    _Gleis.NameStil = E1_Eintrag.Name_GER
                Next
                _Gleis.u3 = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@u3
                _Gleis.NoSound = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@NoSound

                _Gleis.TipTxt = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@TipTxt
                _Gleis.TipBGCR = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@TipBGCR, ".", MeinDezimalzeichen)
                ' A tip colour value of zero is replaced by 1, and the same rule is applied to
                ' each of the three tip colour values and to TipShow.
                If _Gleis.TipBGCR = 0 Then _Gleis.TipBGCR = 1
                _Gleis.TipBGCG = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@TipBGCG, ".", MeinDezimalzeichen)
                If _Gleis.TipBGCG = 0 Then _Gleis.TipBGCG = 1
                _Gleis.TipBGCB = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@TipBGCB, ".", MeinDezimalzeichen)
                If _Gleis.TipBGCB = 0 Then _Gleis.TipBGCB = 1
                _Gleis.TipShow = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@TipShow, ".", MeinDezimalzeichen)
                If _Gleis.TipShow = 0 Then _Gleis.TipShow = 1
                ' Because this is set inside the Try, Anzeigen stays unset whenever any earlier
                ' read in this block has failed.
                _Gleis.Anzeigen = True

                ' XML names are case-sensitive, so the attribute must be spelled Key_Id even
                ' though the field is Key_ID.
                _Gleis.Key_ID = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).@Key_Id
                ' Value of an element sequence gives the text of the first KontaktZiel child, or
                ' Nothing when there is none.
                _Gleis.KontaktZiel = _XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("KontaktZiel").Value

                ' The Dreibein element must hold at least four Vektor children, taken in order as
                ' position, direction, normal and binormal; fewer raises an index error that ends
                ' the Try here.
                _Gleis.PosX = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(0).@x, ".", MeinDezimalzeichen)
                _Gleis.PosY = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(0).@y, ".", MeinDezimalzeichen)
                _Gleis.PosZ = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(0).@z, ".", MeinDezimalzeichen)
                _Gleis.DirX = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(1).@x, ".", MeinDezimalzeichen)
                _Gleis.DirY = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(1).@y, ".", MeinDezimalzeichen)
                _Gleis.DirZ = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(1).@z, ".", MeinDezimalzeichen)
                _Gleis.NorX = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(2).@x, ".", MeinDezimalzeichen)
                _Gleis.NorY = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(2).@y, ".", MeinDezimalzeichen)
                _Gleis.NorZ = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(2).@z, ".", MeinDezimalzeichen)
                _Gleis.BinX = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(3).@x, ".", MeinDezimalzeichen)
                _Gleis.BinY = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(3).@y, ".", MeinDezimalzeichen)
                _Gleis.BinZ = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Dreibein").Elements("Vektor")(3).@z, ".", MeinDezimalzeichen)

                ' The element name carries an s that the field name lacks, and the attribute comes
                ' from the first matching child only.
                _Gleis.Anfangfuehrungsverdrehung = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Anfangsfuehrungsverdrehung").@Wert, ".", MeinDezimalzeichen)
                _Gleis.Kruemmung = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Charakteristik").@Kruemmung, ".", MeinDezimalzeichen)
                _Gleis.Torsion = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Charakteristik").@Torsion, ".", MeinDezimalzeichen)
                _Gleis.Fuehrungsverdrehung = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Charakteristik").@Fuehrungsverdrehung, ".", MeinDezimalzeichen)
                _Gleis.Kurve = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Charakteristik").@Kurve, ".", MeinDezimalzeichen)
                _Gleis.Laenge = Replace(_XE.Elements("Gleissystem")(_GleisSystemID).Elements("Gleis")(_Index).Elements("Charakteristik").@Laenge, ".", MeinDezimalzeichen)

                'Kontrollausgabe für den eine Wendel
                If _Gleis.data = 18 Then
                    _Anz_Rampengleise = _XE.Elements("Gebaeudesammlung")(0).Elements("Immobile").Count    ' Dient der Datenkontrolle !!!
                End If

            Catch Ex As Exception

            End Try

            '   Wenn ein Gleis eingelesen wird, daß vom Abstand eines Abschnittes später verändert werden soll, ist folgende Stelle zum Umprogrammieren wichtig.
            '   Hier werden die Gleise genauer analysiert, für die Funktion "Abstände ändern" müssen aber andere als vorgegebene Gleistypen untersucht werden!

            If _Gleis.GleisID = 49 Then
                _Str = ""
            End If


            Dim neu_Kurve As Double
            Dim neu_Winkel As Double

            ' The start direction in degrees comes from the X part of the normal, sign inverted;
            ' e.g. NorX 0.5 gives Asin 30 degrees and so -30. A NorX outside -1 to 1 yields NaN.
            neu_Winkel = Math.Asin(_Gleis.NorX) * 180 / Math.PI * -1

            ' Curvature times length is the swept angle in radians, turned into degrees here; e.g.
            ' curvature 0.01 (radius 100) and length 157.08 give 1.5708 radians, so 90 degrees.
            neu_Kurve = _Gleis.Kruemmung * 360 * _Gleis.Laenge / (2 * Math.PI)


            ' Drawing coordinates are the stored ones divided by 100, with Y negated; every Y
            ' value written below is flipped the same way.
            _Gleis.SX = _Gleis.PosX / 100
            _Gleis.SY = _Gleis.PosY / 100 * -1
            _Gleis.BereitsGespeichert = True

            ' Zero curvature means a straight piece, which also keeps the 1 / Kruemmung below from
            ' dividing by zero.
            If _Gleis.Kruemmung <> 0 Then
                _Gleis.Gerade = False

                ' Rc is the radius and is kept positive; the sign of the curvature is handled
                ' separately by the quadrant blocks, e.g. curvature -0.005 gives Rc 200.
                Dim Rc As Double = 1 / _Gleis.Kruemmung

                If Rc < 0 Then Rc *= -1

                ' lhx is made non-negative so each block can choose its sign from the sign of
                ' NorX, while lhy keeps its sign and only the curvature decides whether it is
                ' added or subtracted.
                Dim lhx As Double = Rc * _Gleis.NorX
                Dim lhy As Double = Rc * _Gleis.NorY

                If lhx < 0 Then lhx *= -1

                '   Berechnung des Radiusrechtecks
                _Gleis.RE_W = 2 * Rc / 100
                ' Width and height are both the diameter over 100, so the rectangle is a square
                ' holding the whole circle; Rc 100 gives 2 by 2.
                _Gleis.RE_H = 2 * Rc / 100

                ' The sweep is the swept angle negated to match the flipped Y axis, e.g. 90
                ' degrees becomes -90.
                _Gleis.Endwinkel = neu_Kurve * -1

                ' Across the blocks the circle centre is position plus Rc times the normal for
                ' positive curvature and minus it for negative, and left and top are that centre
                ' minus Rc. Example: PosX 1000, PosY 500, normal (0, 1), curvature 0.01 gives lhy
                ' 100, left 9, top -7 and start angle 90, i.e. centre (10, -6). The start angle is
                ' chosen per quadrant of the normal.
                If _Gleis.NorX <= 0 And _Gleis.NorY >= 0 And _Gleis.Kruemmung > 0 Then
                    _Gleis.RE_L = (_Gleis.PosX - lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 - lhy - Rc) / 100
                    _Gleis.Startwinkel = 90 - neu_Winkel
                End If
                If _Gleis.NorX <= 0 And _Gleis.NorY >= 0 And _Gleis.Kruemmung < 0 Then
                    _Gleis.RE_L = (_Gleis.PosX + lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 + lhy - Rc) / 100
                    _Gleis.Startwinkel = 270 - neu_Winkel
                End If

                If _Gleis.NorX <= 0 And _Gleis.NorY <= 0 And _Gleis.Kruemmung > 0 Then
                    _Gleis.RE_L = (_Gleis.PosX - lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 - lhy - Rc) / 100
                    _Gleis.Startwinkel = 270 + neu_Winkel
                End If
                If _Gleis.NorX <= 0 And _Gleis.NorY <= 0 And _Gleis.Kruemmung < 0 Then
                    _Gleis.RE_L = (_Gleis.PosX + lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 + lhy - Rc) / 100
                    _Gleis.Startwinkel = 90 + neu_Winkel
                End If

                ' The tests use <= and >=, so a normal with a zero component matches two blocks
                ' and the later one's values stand; normal (0, 1) with positive curvature hits
                ' both positive-curvature blocks for NorY >= 0, and since lhx and neu_Winkel are 0
                ' both give the same square and start angle 90.
                If _Gleis.NorX >= 0 And _Gleis.NorY <= 0 And _Gleis.Kruemmung > 0 Then
                    _Gleis.RE_L = (_Gleis.PosX + lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 - lhy - Rc) / 100
                    _Gleis.Startwinkel = 270 + neu_Winkel
                End If
                If _Gleis.NorX >= 0 And _Gleis.NorY <= 0 And _Gleis.Kruemmung < 0 Then
                    _Gleis.RE_L = (_Gleis.PosX - lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 + lhy - Rc) / 100
                    _Gleis.Startwinkel = 90 + neu_Winkel
                End If

                If _Gleis.NorX >= 0 And _Gleis.NorY >= 0 And _Gleis.Kruemmung > 0 Then
                    _Gleis.RE_L = (_Gleis.PosX + lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 - lhy - Rc) / 100
                    _Gleis.Startwinkel = 90 - neu_Winkel
                End If
                If _Gleis.NorX >= 0 And _Gleis.NorY >= 0 And _Gleis.Kruemmung < 0 Then
                    _Gleis.RE_L = (_Gleis.PosX - lhx - Rc) / 100
                    _Gleis.RE_T = (_Gleis.PosY * -1 + lhy - Rc) / 100
                    _Gleis.Startwinkel = 270 - neu_Winkel
                End If

                '   Berechnung des Zielpunktes
                '   -------------------------------------
                Dim gLaenge, gWinkel, gFaktor As Single
                Dim s1, zx, zy As Single

                ' These values are Single, so the end point carries less precision than the Double
                ' results above.
                gLaenge = _Gleis.Laenge
                ' The swept angle in radians, signed by the curvature.
                gWinkel = _Gleis.Kruemmung * gLaenge
                ' Length over angle is 1 / Kruemmung, the signed radius; a negative curvature
                ' makes both this and the angle negative.
                gFaktor = gLaenge / gWinkel
                ' s1 is the chord length from start to end of the arc; e.g. radius 100 and 1.5708
                ' radians give 200 * Sin(0.7854) = 141.42.
                s1 = 2 * gFaktor * Math.Sin(gWinkel / 2)
                '   Begin --- des lokalen Koordinatensystems:
                zx = ((_Gleis.DirX * Math.Cos(gWinkel / 2) - _Gleis.DirY * Math.Sin(gWinkel / 2)) * s1 + _Gleis.PosX) / 100
                ' The chord runs along the start direction turned by half the swept angle; with
                ' direction (1, 0), position (1000, 500) and the arc above, this gives (11, 6),
                ' stored as ZX 11 and ZY -6.
                zy = ((_Gleis.DirY * Math.Cos(gWinkel / 2) + _Gleis.DirX * Math.Sin(gWinkel / 2)) * s1 + _Gleis.PosY) / 100
                '   Ende  --- des lokalen Koordinatensystems
                _Gleis.ZX = zx
                _Gleis.ZY = zy * -1
            Else
                ' A straight piece ends one length along its direction; length 200, direction (0,
                ' 1) and position (1000, 500) give ZX 10 and ZY -7.
                _Gleis.Gerade = True
                _Gleis.ZX = _Gleis.Laenge / 100 * _Gleis.DirX + _Gleis.PosX / 100
                _Gleis.ZY = (_Gleis.Laenge / 100 * _Gleis.DirY + _Gleis.PosY / 100) * -1
            End If

            ' Neighbour lookup, where the last match always wins. Connector 0 of this piece fills
            ' Anfang. vGL5 runs later and overwrites Anfang whenever this piece is GleisID2 at
            ' connector 0, so the order of these blocks decides the result.
            Dim vGL1 = (From Data In _GLV Where Data.GleisID1 = _Gleis.GleisID And Data.GleisAnschluss1 = 0).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            ' Only GleisID2 of each copied entry is read, and a connector with no entry leaves
            ' Anfang unset.
            For Each GL_Eintrag In vGL1
                _Gleis.Anfang = GL_Eintrag.GleisID2
            Next

            ' Connector 1 fills Fahrt, 2 fills Abzweig and 3 fills KoAbzweig, each with the
            ' GleisID of the piece on the other side; connector numbers above 3 are never looked
            ' at.
            Dim vGL2 = (From Data In _GLV Where Data.GleisID1 = _Gleis.GleisID And Data.GleisAnschluss1 = 1).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL2
                _Gleis.Fahrt = GL_Eintrag.GleisID2
            Next

            Dim vGL3 = (From Data In _GLV Where Data.GleisID1 = _Gleis.GleisID And Data.GleisAnschluss1 = 2).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL3
                _Gleis.Abzweig = GL_Eintrag.GleisID2
            Next

            Dim vGL4 = (From Data In _GLV Where Data.GleisID1 = _Gleis.GleisID And Data.GleisAnschluss1 = 3).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL4
                _Gleis.KoAbzweig = GL_Eintrag.GleisID2
            Next

            ' Connections stored with this piece on the second side are read for connectors 0 to 3
            ' as well. They override the Anfang, Fahrt, Abzweig and KoAbzweig values set above.
            Dim vGL5 = (From Data In _GLV Where Data.GleisID2 = _Gleis.GleisID And Data.GleisAnschluss2 = 0).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            ' From this side the neighbour is GleisID1, the piece named first in the entry.
            For Each GL_Eintrag In vGL5
                _Gleis.Anfang = GL_Eintrag.GleisID1
            Next

            Dim vGL6 = (From Data In _GLV Where Data.GleisID2 = _Gleis.GleisID And Data.GleisAnschluss2 = 1).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL6
                _Gleis.Fahrt = GL_Eintrag.GleisID1
            Next

            Dim vGL7 = (From Data In _GLV Where Data.GleisID2 = _Gleis.GleisID And Data.GleisAnschluss2 = 2).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL7
                _Gleis.Abzweig = GL_Eintrag.GleisID1
            Next

            Dim vGL8 = (From Data In _GLV Where Data.GleisID2 = _Gleis.GleisID And Data.GleisAnschluss2 = 3).Select(Function(t) New Daten_Verbindung() With {.GLVIndex = t.GLVIndex,
                                                                                                                          .GleisID1 = t.GleisID1,
                                                                                                                          .GleisAnschluss1 = t.GleisAnschluss1,
                                                                                                                          .GleisID2 = t.GleisID2,
                                                                                                                          .GleisAnschluss2 = t.GleisAnschluss2,
                                                                                                                          .SystemID = t.SystemID})
            For Each GL_Eintrag In vGL8
                _Gleis.KoAbzweig = GL_Eintrag.GleisID1
            Next
        End If

        ' The record is returned even when the Try stopped early, so a caller gets a partly filled
        ' record with no error signal.
        Return _Gleis
    End Function

End Class
