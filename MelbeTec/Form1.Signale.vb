' Computes, for each signal of one track system, two display points at the end of the signal's
' effective distance and appends them to ListeSignaleH as a copy of the signal. HSignal reads
' ListeSignale and Liste_Gleise. It first walks from the signal's own track through the Fahrt and
' Anfang links of neighbouring tracks until the effective distance is used up. It then places the
' points beside that track, either on a straight line or on an arc. HSignal only appends to
' ListeSignaleH and never clears it, so calling it again for the same system adds the entries
' again. Small integer helpers for grid position, size and difference, and a wrapper that starts
' the track connection search, follow at the end.
Imports System.Data.SQLite
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Runtime.InteropServices
Imports Tracks

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles every signal whose GleisSystem equals _SystemID. A signal gets an entry in
    ''' ListeSignaleH only when its end point is found, either on its own track or within 100 steps
    ''' of the walk.
    ''' </summary>
    Public Sub HSignal(ByVal _SystemID As Integer)
        Dim Bol_Ende, Bol_geradeStrecke As Boolean
        Dim Int_NextGleisID As Integer
        ' refSignalDistanz is how much of the effective distance is left past the end of the track
        ' being looked at. Zero or less means the point lies on that track.
        Dim refSignalDistanz As Single = 0
        Dim DistanzImGleis As Single
        Int_NextGleisID = 0
        ' These three values record where the walk stopped. The coordinate code reads them after
        ' the Do loop.
        Dim ZielGleisID As Integer
        Dim ZielDistanz As Single
        Dim ZielEinfahrt As String
        Dim VorherigesGleis As Integer = 0
        Bol_Ende = True
        Bol_geradeStrecke = True
        ZielGleisID = 0
        ZielEinfahrt = ""
        ZielDistanz = 0


        'Prüfen ob NächstesGleis Gleis oder Abzweig ist
        For Each sg As Tracks.Daten_Signal In ListeSignale
            ' Tracks are always matched by both GleisID and GleisSystemID, never by GleisID alone.
            If sg.GleisSystem = _SystemID Then
                For Each item In Liste_Gleise
                    If sg.GleisID = item.GleisID And item.GleisSystemID = _SystemID Then
                        ' ParaOderAnti 1 measures the effective distance towards the track's
                        ' Laenge end and continues into the Fahrt neighbour. Any other value
                        ' measures towards position 0 and continues into the Anfang neighbour.
                        If sg.ParaOderAnti = 1 Then
                            If item.Fahrt = 0 Then
                                Bol_geradeStrecke = False
                            End If
                            ' Only the part beyond the track end is left over. For example, Laenge
                            ' 1000, Position 900 and wirkungsdistanz 500 give 500 - 100 = 400
                            ' still to go.
                            refSignalDistanz = sg.wirkungsdistanz - (item.Laenge - sg.Position) 'Position wird abgezogen und zur Distanz zugezählt
                            Int_NextGleisID = item.Fahrt
                            ' VorherigesGleis records the track just left. The walk below uses it to
                            ' tell which end of the next track it enters through.
                            VorherigesGleis = item.GleisID
                        Else
                            If item.Anfang = 0 Then
                                Bol_geradeStrecke = False
                            End If
                            ' Towards the start, the signal's Position is the distance to the
                            ' track end. For example, Position 300 and wirkungsdistanz 500 leave
                            ' 200 for the neighbour tracks.
                            refSignalDistanz = sg.wirkungsdistanz - sg.Position
                            Int_NextGleisID = item.Anfang
                            VorherigesGleis = item.GleisID
                        End If
                        ' The first matching track is used, and later duplicates are ignored.
                        Exit For
                    End If
                Next

                ' Zero or less means the point stays on the signal's own track, so the walk below
                ' is skipped.
                If refSignalDistanz <= 0 Then
                    Bol_Ende = True
                Else
                    Bol_Ende = False
                End If

                ' A new Daten_Signal is filled field by field, so the entries in ListeSignaleH are
                ' separate objects from those in ListeSignale. SX1 and SY1 are not copied because
                ' the code below sets them. A field added to Daten_Signal has to be added here to
                ' be carried over.
                Dim sg1 = New Tracks.Daten_Signal
                sg1.ActDelay = sg.ActDelay
                sg1.Anzeigen = sg.Anzeigen
                sg1.Blau = sg.Blau
                sg1.clsid = sg.clsid
                sg1.Count = sg.Count
                sg1.Delay = sg.Delay
                sg1.fireOnAnti = sg.fireOnAnti
                sg1.fireOnPara = sg.fireOnPara
                sg1.Fn = sg.Fn
                sg1.GleisID = sg.GleisID
                sg1.GleisSystem = sg.GleisSystem
                sg1.Gruen = sg.Gruen
                sg1.Hofs = sg.Hofs
                sg1.Key_ID = sg.Key_ID
                sg1.KontaktZiel = sg.KontaktZiel
                sg1.Markiert = sg.Markiert
                sg1.name = sg.name
                sg1.ParaOderAnti = sg.ParaOderAnti
                sg1.Position = sg.Position
                sg1.Rot = sg.Rot
                sg1.Route = sg.Route
                sg1.Routes = sg.Routes
                sg1.SgID = sg.SgID
                sg1.SignalData = sg.SignalData
                sg1.Status = sg.Status
                sg1.stellung = sg.stellung
                sg1.StopAt = sg.StopAt
                sg1.SX = sg.SX
                sg1.SY = sg.SY
                sg1.Vofs = sg.Vofs
                sg1.wirkungsdistanz = sg.wirkungsdistanz


                If Bol_Ende = True Then
                    For Each item In Liste_Gleise
                        'Startsignal fertig berechnet
                        If item.GleisID = sg.GleisID And item.GleisSystemID = _SystemID Then
                            ' Towards the start, the point lies at Position - wirkungsdistanz from
                            ' the track start. Bol_Ende ensures this is not negative. The start
                            ' point is shifted 150 along the normal to sit beside the track.
                            If sg.ParaOderAnti = 0 Then
                                Dim Xm2 = item.PosX + 150 * item.NorX
                                Dim Ym2 = item.PosY + 150 * item.NorY
                                ' For example, Position 500 and wirkungsdistanz 200 give GLR 300,
                                ' measured from the track start.
                                Dim GLR = sg.Position - sg.wirkungsdistanz
                                ' Lje is the angle the track turns over GLR. GLR / Lje reduces to
                                ' 1 / Kruemmung, so R is the track radius widened by 150 for the
                                ' side offset. On the straight branch R is never read, and the
                                ' division by zero there yields a non-finite Single without an
                                ' exception.
                                Dim Lje As Single = item.Kruemmung * GLR
                                Dim R = GLR / Lje + 150

                                ' On a straight track the point is the shifted start plus GLR
                                ' along the direction vector.
                                If item.Kruemmung = 0 Then
                                    Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                    Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                    ' Coordinates are divided by 100 and Y changes sign. The same
                                    ' scaling is used for every point written below.
                                    sg1.SX = XGerade / 100
                                    sg1.SY = (YGerade / 100) * (-1)


                                    ' The second point lies 280 further back towards the track
                                    ' start, so SX/SY and SX1/SY1 together give the signal's
                                    ' orientation.
                                    Dim GLR2 = GLR - 280
                                    Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                    Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                    sg1.SX1 = XGerade2 / 100
                                    sg1.SY1 = (YGerade2 / 100) * (-1)
                                Else
                                    ' On a circular arc that starts tangent to Dir, the end point
                                    ' after angle Lje lies at chord length 2·R·sin(Lje/2).
                                    Dim Sehne As Single = (2 * R * Sin(Lje / 2))
                                    ' The chord points along Dir turned by half the arc angle.
                                    ' This is the standard rotation of (DirX, DirY) by Lje/2.
                                    Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                    Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                    sg1.SX = Xr
                                    sg1.SY = Yr * (-1)

                                    'Neigungswinkel-zweiten Signalpunkt berechnen
                                    Dim GLR2 = GLR - 280
                                    ' The second point repeats the arc formula at the shorter
                                    ' length GLR2. Its radius again reduces to 1 / Kruemmung +
                                    ' 150.
                                    Dim Lje2 As Single = item.Kruemmung * GLR2
                                    Dim R2 = GLR2 / Lje2
                                    R2 = R2 + 150

                                    Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                    Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                    Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                    sg1.SX1 = Xr2
                                    sg1.SY1 = Yr2 * (-1) 'Stein checken
                                End If
                                ListeSignaleH.Add(sg1)
                            End If
                            ' Towards the Laenge end, the point lies at Position +
                            ' wirkungsdistanz. Bol_Ende ensures this is not past Laenge. The
                            ' offset is 150 along the negative normal.
                            If sg.ParaOderAnti = 1 Then
                                Dim Ym2 = item.PosY - 150 * item.NorY
                                Dim Xm2 = item.PosX - 150 * item.NorX
                                ' For example, Position 200 and wirkungsdistanz 300 give GLR 500,
                                ' and the second point then lies at 780.
                                Dim GLR = sg.Position + sg.wirkungsdistanz
                                Dim Lje As Single = item.Kruemmung * GLR
                                Dim R = GLR / Lje + 150

                                If item.Kruemmung = 0 Then
                                    Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                    Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                    sg1.SX = XGerade / 100
                                    sg1.SY = (YGerade / 100) * (-1)

                                    ' In this direction the second point lies 280 further on, so
                                    ' it follows the direction of travel.
                                    Dim GLR2 = GLR + 280
                                    Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                    Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                    sg1.SX1 = XGerade2 / 100
                                    sg1.SY1 = (YGerade2 / 100) * (-1)
                                Else
                                    Dim Sehne As Single = (2 * R * Sin(Lje / 2))

                                    Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                    Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                    sg1.SX = Xr
                                    sg1.SY = Yr * (-1)

                                    'Neigungswinkel-zweiten Signalpunkt berechnen
                                    Dim GLR2 = GLR + 280
                                    Dim Lje2 As Single = item.Kruemmung * GLR2
                                    Dim R2 = GLR2 / Lje2
                                    R2 = R2 + 150

                                    Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                    Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                    Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                    sg1.SX1 = Xr2
                                    sg1.SY1 = Yr2 * (-1)

                                End If
                                ListeSignaleH.Add(sg1)
                            End If
                            ' Only the first track matching the signal is used for placing it.
                            Exit For 'Fertig für dieses Signal
                            'Ist noch nicht fertig berechnet
                        End If
                        'Ist der Punkt ein Gleis oder eine Weiche?
                    Next
                Else
                    ' This is the walk across neighbouring tracks. Each pass of the Do loop
                    ' handles exactly one track and subtracts its length from refSignalDistanz.
                    Dim Einfahrt = ""
                    Dim count As Integer = 0
                    ZielEinfahrt = ""
                    Do
                        For Each item In Liste_Gleise
                            If item.GleisID = Int_NextGleisID And item.GleisSystemID = _SystemID Then
                                ' This looks up the same track again. The entry end is decided by
                                ' whether its Anfang link points back to the track just left.
                                For Each ITem1 In Liste_Gleise
                                    If ITem1.GleisID = Int_NextGleisID And ITem1.GleisSystemID = _SystemID Then
                                        ' For example, if the walk came from track 7 and this
                                        ' track's Anfang is 7, it is entered at its start and left
                                        ' through its Fahrt link.
                                        If ITem1.Anfang = VorherigesGleis Then
                                            Einfahrt = "Fahrt"
                                        Else
                                            Einfahrt = "Gegenfahrt"
                                        End If
                                        Exit For
                                    End If

                                Next
                                ' DistanzImGleis keeps the distance before this track's length is
                                ' subtracted. When the walk stops, that is how far into this track
                                ' the point lies, counted from the end it was entered through.
                                DistanzImGleis = refSignalDistanz
                                'Stecken des Punktes checken !?

                                If Einfahrt = "Fahrt" Then
                                    Int_NextGleisID = item.Fahrt
                                Else
                                    Int_NextGleisID = item.Anfang
                                End If
                                VorherigesGleis = item.GleisID
                                ' Trace: 400 left and a track of length 300 leave 100, so the walk
                                ' goes on. A next track of length 600 then gives -500, so the walk
                                ' stops with ZielDistanz 100 on that track.
                                refSignalDistanz = refSignalDistanz - item.Laenge


                                If refSignalDistanz <= 0 Then
                                    ' ZielDistanz, ZielGleisID and ZielEinfahrt hand the final
                                    ' track, the distance into it and the entry direction to the
                                    ' coordinate code below.
                                    ZielDistanz = DistanzImGleis
                                    ZielGleisID = item.GleisID
                                    ZielEinfahrt = Einfahrt
                                    Exit Do
                                End If
                                ' Once the current track is handled, the For Each ends and the
                                ' next Do pass looks up the new Int_NextGleisID.
                                Exit For
                            End If
                        Next
                        count = count + 1
                        ' count also grows on passes where no track matches, for example when
                        ' Int_NextGleisID is 0 at an open end. Such a walk runs until the cap.
                        ' When the cap ends the walk, this pass does not set ZielEinfahrt.
                        If count = 100 Then
                            Exit Do
                        End If
                    Loop

                    ' Entered at the start, so ZielDistanz is measured from the track start and the
                    ' second point lies 280 further on.
                    If ZielEinfahrt = "Fahrt" Then
                        For Each item In Liste_Gleise
                            If item.GleisID = ZielGleisID And item.GleisSystemID = _SystemID Then

                                ' For an entry at the start, both signal directions shift the
                                ' point 150 along the negative normal. Here the radius is 1 /
                                ' Kruemmung - 150.
                                If sg.ParaOderAnti = 0 Then
                                    Dim Xm2 = item.PosX - 150 * item.NorX
                                    Dim Ym2 = item.PosY - 150 * item.NorY
                                    ' ZielDistanz is already measured from the track start. In the
                                    ' trace above, GLR is 100 and the second point lies at 380.
                                    Dim GLR = ZielDistanz
                                    Dim Lje As Single = item.Kruemmung * GLR
                                    Dim R = GLR / Lje - 150
                                    If item.Kruemmung = 0 Then
                                        Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                        Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                        sg1.SX = XGerade / 100
                                        sg1.SY = (YGerade / 100) * (-1)

                                        Dim GLR2 As Single = 0
                                        GLR2 = GLR + 280
                                        Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                        Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                        sg1.SX1 = XGerade2 / 100
                                        sg1.SY1 = (YGerade2 / 100) * (-1)
                                    Else
                                        Dim Sehne As Single = (2 * R * Sin(Lje / 2))
                                        Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                        Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                        sg1.SX = Xr
                                        sg1.SY = Yr * (-1)

                                        'Neigungswinkel-zweiten Signalpunkt berechnen
                                        Dim GLR2 As Single
                                        GLR2 = GLR + 280
                                        Dim Lje2 As Single = item.Kruemmung * GLR2
                                        Dim R2 = GLR2 / Lje2
                                        R2 = R2 - 150
                                        Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                        Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                        Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                        sg1.SX1 = Xr2
                                        sg1.SY1 = Yr2 * (-1)
                                    End If
                                    ListeSignaleH.Add(sg1)
                                End If
                                ' This has the same side offset as the branch above, but the
                                ' radius is widened by 150 instead of reduced.
                                If sg.ParaOderAnti = 1 Then
                                    Dim Xm2 = item.PosX - 150 * item.NorX
                                    Dim Ym2 = item.PosY - 150 * item.NorY
                                    Dim GLR = ZielDistanz
                                    Dim Lje As Single = item.Kruemmung * GLR
                                    Dim R = GLR / Lje + 150
                                    If item.Kruemmung = 0 Then

                                        Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                        Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                        sg1.SX = XGerade / 100
                                        sg1.SY = (YGerade / 100) * (-1)

                                        Dim GLR2 As Single
                                        GLR2 = GLR + 280
                                        Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                        Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                        sg1.SX1 = XGerade2 / 100
                                        sg1.SY1 = (YGerade2 / 100) * (-1)
                                    Else
                                        Dim Sehne As Single = (2 * R * Sin(Lje / 2))
                                        Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                        Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                        sg1.SX = Xr
                                        sg1.SY = Yr * (-1)

                                        'Neigungswinkel-zweiten Signalpunkt berechnen
                                        Dim GLR2 As Single
                                        GLR2 = GLR + 280
                                        Dim Lje2 As Single = item.Kruemmung * GLR2
                                        Dim R2 = GLR2 / Lje2
                                        R2 = R2 + 150

                                        Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                        Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                        Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                        sg1.SX1 = Xr2
                                        sg1.SY1 = Yr2 * (-1)

                                    End If
                                    ListeSignaleH.Add(sg1)
                                End If
                                ' Only the first track matching ZielGleisID is placed.
                                Exit For
                            End If
                        Next
                    End If

                    ' If the walk reached the 100-step cap without stopping, ZielEinfahrt is still
                    ' empty. Then neither this branch nor the Fahrt branch runs, and the signal
                    ' gets no entry.
                    If ZielEinfahrt = "Gegenfahrt" Then
                        For Each item In Liste_Gleise
                            If item.GleisID = ZielGleisID And item.GleisSystemID = _SystemID Then
                                'Stecken des Punktes checken !?
                                If sg.ParaOderAnti = 0 Then
                                    ' For an entry at the end, both signal directions shift the
                                    ' point 150 along the positive normal.
                                    Dim Xm2 = item.PosX + 150 * item.NorX
                                    Dim Ym2 = item.PosY + 150 * item.NorY
                                    ' Entered at the end, so the position from the track start is
                                    ' Laenge - ZielDistanz. For example, Laenge 800 and ZielDistanz
                                    ' 300 give 500. The second point lies 280 back towards the
                                    ' start.
                                    Dim GLR As Single = item.Laenge - ZielDistanz
                                    Dim Lje As Single = item.Kruemmung * GLR
                                    ' For ParaOderAnti 0 the radius is reduced by 150, as in the
                                    ' Fahrt branch.
                                    Dim R = GLR / Lje - 150
                                    If item.Kruemmung = 0 Then
                                        Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                        Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                        sg1.SX = XGerade / 100
                                        sg1.SY = (YGerade / 100) * (-1)

                                        Dim GLR2 As Single
                                        ' The second point lies 280 towards the track start, which
                                        ' is the direction the walk was moving in this track.
                                        GLR2 = GLR - 280
                                        Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                        Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                        sg1.SX1 = XGerade2 / 100
                                        sg1.SY1 = (YGerade2 / 100) * (-1)
                                    Else
                                        Dim Sehne As Single = (2 * R * Sin(Lje / 2))
                                        Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                        Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                        sg1.SX = Xr
                                        sg1.SY = Yr * (-1)

                                        'Neigungswinkel-zweiten Signalpunkt berechnen
                                        Dim GLR2 As Single
                                        GLR2 = GLR - 280
                                        Dim Lje2 As Single = item.Kruemmung * GLR2
                                        Dim R2 = GLR2 / Lje2
                                        R2 = R2 - 150

                                        Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                        Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                        Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                        sg1.SX1 = Xr2
                                        sg1.SY1 = Yr2 * (-1)
                                    End If
                                    ListeSignaleH.Add(sg1)
                                End If
                                ' Same position and offset as the branch above, but the radius is
                                ' widened by 150.
                                If sg.ParaOderAnti = 1 Then
                                    Dim Xm2 = item.PosX + 150 * item.NorX
                                    Dim Ym2 = item.PosY + 150 * item.NorY
                                    ' For example, Laenge 600 and ZielDistanz 100 place the point
                                    ' at 500 and the second point at 220.
                                    Dim GLR As Single = item.Laenge - ZielDistanz
                                    Dim Lje As Single = item.Kruemmung * GLR
                                    Dim R = GLR / Lje + 150

                                    If item.Kruemmung = 0 Then
                                        Dim XGerade As Single = (item.DirX * GLR + Xm2)
                                        Dim YGerade As Single = (item.DirY * GLR + Ym2)
                                        sg1.SX = XGerade / 100
                                        sg1.SY = (YGerade / 100) * (-1)

                                        Dim GLR2 As Single
                                        GLR2 = GLR - 280
                                        Dim XGerade2 As Single = (item.DirX * GLR2 + Xm2)
                                        Dim YGerade2 As Single = (item.DirY * GLR2 + Ym2)
                                        sg1.SX1 = XGerade2 / 100
                                        sg1.SY1 = (YGerade2 / 100) * (-1)
                                    Else
                                        Dim Sehne As Single = (2 * R * Sin(Lje / 2))
                                        Dim Xr As Single = ((item.DirX * Cos(Lje / 2) - item.DirY * Sin(Lje / 2)) * Sehne + Xm2) / 100
                                        Dim Yr As Single = ((item.DirY * Cos(Lje / 2) + item.DirX * Sin(Lje / 2)) * Sehne + Ym2) / 100
                                        sg1.SX = Xr
                                        sg1.SY = Yr * (-1)

                                        'Neigungswinkel-zweiten Signalpunkt berechnen
                                        Dim GLR2 As Single
                                        GLR2 = GLR - 280
                                        Dim Lje2 As Single = item.Kruemmung * GLR2
                                        Dim R2 = GLR2 / Lje2
                                        R2 = R2 + 150

                                        Dim Sehne2 As Single = (2 * R2 * Sin(Lje2 / 2))
                                        Dim Xr2 As Single = ((item.DirX * Cos(Lje2 / 2) - item.DirY * Sin(Lje2 / 2)) * Sehne2 + Xm2) / 100
                                        Dim Yr2 As Single = ((item.DirY * Cos(Lje2 / 2) + item.DirX * Sin(Lje2 / 2)) * Sehne2 + Ym2) / 100
                                        sg1.SX1 = Xr2
                                        sg1.SY1 = Yr2 * (-1)
                                    End If
                                    ListeSignaleH.Add(sg1)
                                End If
                                ' Only the first track matching ZielGleisID is placed.
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Verbindet alle unverbundenen Gleisenden untereinander mittels Multithreading
    ''' </summary>
    ''' <param name="_SystemID">Gleissystem ID</param>
    Public Sub GleisVerbindungenAuswerten(ByVal _SystemID As Integer)
        ' Parallel.Invoke returns only after every action has finished. With one action, the
        ' caller waits until VerbindungSuchenParallel(_SystemID) completes.
        Parallel.Invoke(
            Sub()
                VerbindungSuchenParallel(_SystemID)
            End Sub)
    End Sub

    ''' <summary>
    ''' Gives the pixel start of a 1-based grid position at cell size _Groesse times _ZoomStufe.
    ''' </summary>
    Public Function PosBerechnen(ByVal _Pos As Integer, ByVal _Groesse As Integer,
                                       ByVal _ZoomStufe As Integer) As Integer
        _Groesse = _Groesse * _ZoomStufe

        Dim ergebnis As Integer = 0

        ' This equals (_Pos - 1) times the scaled size. For example, _Pos 3, _Groesse 10 and
        ' _ZoomStufe 2 give a size of 20 and a start of 40, while _Pos 1 always gives 0.
        ergebnis = (_Pos * _Groesse) - _Groesse

        Return ergebnis
    End Function

    ''' <summary>
    ''' Gives one less than the scaled size. For example, 10 and 2 give 19, so a cell starting at 20
    ''' from PosBerechnen ends at 39, one short of the next cell at 40.
    ''' </summary>
    Public Function GrBerechnen(ByVal _Groesse As Integer, ByVal _Zoomstufe As Integer) As Integer
        Dim ergebnis As Integer = ((_Groesse) * _Zoomstufe) - 1

        Return ergebnis
    End Function

    ''' <summary>
    ''' No return type is declared, so the Integer difference is returned as Object. For example,
    ''' _Ziel 7 and _Start 3 give 4, and the result is negative when _Ziel is smaller than _Start.
    ''' </summary>
    Public Function DifferenBerechnen(ByVal _Ziel As Integer, ByVal _Start As Integer)
        Dim ergebnis As Integer = _Ziel - _Start

        Return ergebnis

    End Function

End Class
