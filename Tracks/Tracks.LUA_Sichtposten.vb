' Reads a Lua script into a Daten_LUA and computes drawing positions for signals and their markers
' on a track network. _LUA_Lesen keeps every line from the first one that opens with FUNCTION, IF
' or END onward. Signal_Berechnen_V_Signal places each selected signal beside its own track.
' Signal_Berechnen_H_Signal places two markers at wirkungsdistanz from the signal, walking from
' track to track through the Anfang and Fahrt neighbour IDs when that distance runs past the
' signal's own track. Both placement methods share one geometry: a point at a distance along a
' straight or curved track, shifted sideways by half of Hofs along the normal, then scaled by
' 1/100 with Y negated.
Imports System.IO


Partial Public Class Tracks


#Region "LUA auslesen"

    ''' <summary>
    ''' When the file does not exist, the new Daten_LUA is returned with nothing added. The
    ''' FUNCTION, IF and END tests look at the upper-cased line after leading blanks are removed, so
    ''' "  if x" counts but "local function f" does not.
    ''' </summary>
    Public Function _LUA_Lesen(ByVal _Datei As String) As Daten_LUA
        Dim luaDaten As New Daten_LUA

        Dim lua_Datei As StreamReader
        Dim mods As StreamReader

        Dim Return_ As String

        Dim strline As String
        Dim strline2 As String

        Dim pos1 As Integer

        If System.IO.File.Exists(_Datei) Then

            Dim sr As New System.IO.StreamReader(_Datei)

            Dim allLines As New System.Collections.Generic.List(Of String)

            ' z only ever grows, so it acts as a switch: once the first FUNCTION, IF or END line
            ' is seen, that line and every line after it are stored.
            Dim z As Integer = 0

            Do While sr.Peek() >= 0

                strline = sr.ReadLine()

                If LTrim(UCase(strline)).StartsWith("FUNCTION") = True Then
                    ' Funktion beginnt
                    z = z + 1

                    ' Takes the text between the first space and the first "(", if there is one.
                    pos1 = InStr(LTrim(strline), " ", CompareMethod.Text)
                    ' For "function foo(a)" the first space is at 9, so Mid gives "foo(a)"; "(" is
                    ' then found at 4 and Left keeps "foo". With no space, InStr gives 0 and Mid
                    ' keeps the whole trimmed line.
                    Return_ = Mid(LTrim(strline), pos1 + 1)
                    pos1 = InStr(LTrim(Return_), "(", CompareMethod.Text)
                    If pos1 > 0 Then Return_ = Left(LTrim(Return_), pos1 - 1)
                End If

                If LTrim(UCase(strline)).StartsWith("IF") = True Then
                    ' funktionsinterne If- Abfragen
                    z = z + 1
                End If

                If LTrim(UCase(strline)).StartsWith("END") = True Then
                    ' Funktion endet
                    z = z + 1
                End If


                ' At this point, strline contains one line from the file.
                ' Process the line however you want.
                allLines.Add(strline)

                ' Each stored entry gets Pos 1 and the raw, untrimmed line, in file order.
                If z >= 1 Then
                    Dim luaDetails = New Daten_LUA_Details
                    luaDetails.Pos = 1
                    luaDetails.Inhalt = strline

                    luaDaten.Funktionen.Add(luaDetails)
                End If

            Loop

            ' Done with the file, so close it.
            sr.Close()


            lua_Datei = New StreamReader(_Datei)

            strline = lua_Datei.ReadLine()


            mods = New StreamReader(_Datei, False)

            strline2 = mods.ReadLine
            Dim iAt As Integer = 0
            Dim iLength As Integer = Len(strline2)
            Dim c As Char


            Do While iAt < iLength
                c = strline2.Chars(iAt)
                iAt = iAt + 1
            Loop

            lua_Datei.Close()
            mods.Close()

        End If

        Return luaDaten
    End Function

#End Region


#Region "Sichtposten"

    ''' <summary>
    ''' Places each signal whose markiert equals _Markiert on its track, found by GleisID within
    ''' GleisSystem. With no matching track SX and SY stay unchanged, and with several the last one
    ''' wins. A ParaOderAnti other than 0 or 1 sets nothing.
    ''' </summary>
    Public Sub Signal_Berechnen_V_Signal(ByVal _Liste_Signale As List(Of Daten_Signal),
                                           ByVal _Liste_Splines As List(Of Daten_Gleis),
                                           ByVal _Markiert As Boolean)
 
        ' Callers choose marked or unmarked signals through _Markiert. Each selected signal is
        ' then matched against every track that shares both its GleisID and its GleisSystem.
        For Each l_signal In From lsign In _Liste_Signale _
                                         Where lsign.markiert = _Markiert _
                                         Select lsign

            For Each _Gleis In From gleis In _Liste_Splines _
                                  Where gleis.GleisID = l_signal.GleisID And gleis.GleisSystemID = l_signal.GleisSystem _
                                  Select gleis

                Dim pos_y As Single
                Dim pos_x As Single

                Dim pos_yy As Single
                Dim pos_xx As Single


                Dim pos As Single

                '********************************************************
                ' Fahrtrichtung
                If l_signal.ParaOderAnti = 0 Then
                    ' The base point is the track's PosX/PosY moved half of Hofs along the normal
                    ' NorX/NorY. ParaOderAnti 0 moves it to the positive side of the normal.
                    pos_y = _Gleis.PosY + l_signal.Hofs / 2 * _Gleis.NorY
                    pos_x = _Gleis.PosX + l_signal.Hofs / 2 * _Gleis.NorX
                    pos = l_signal.Position

                    If _Gleis.Kruemmung = 0 Then
                        ' On a straight track the signal lies Position units along DirX/DirY from
                        ' the shifted base point. Example: PosX 0, PosY 0, NorY 1, Hofs 400, DirX
                        ' 1, DirY 0 and Position 500 give pos_x 0, pos_y 200, SX 5 and SY -2.
                        l_signal.SX = (_Gleis.DirX * pos + pos_x) / 100
                        l_signal.SY = (_Gleis.DirY * pos + pos_y) / 100 * -1
                    Else
                        ' On a curve, Position is read as degrees to get alpha. The chord length
                        ' is 2 * Position * Kruemmung * sin(alpha/2), laid along DirX/DirY rotated
                        ' by +alpha/2. Example: Position 90 and Kruemmung 0.01 give alpha = pi/2
                        ' and Sehnen = 1.8 * sin(pi/4), about 1.27.
                        Dim alpha = Math.PI * pos / 180

                        Dim Sehnen = 2 * (pos * _Gleis.Kruemmung) * Math.Sin((alpha / 2))

                        l_signal.SX = ((_Gleis.DirX * Math.Cos(alpha / 2) - _Gleis.DirY * Math.Sin(alpha / 2)) * Sehnen + pos_x) / 100
                        l_signal.SY = ((_Gleis.DirY * Math.Cos(alpha / 2) + _Gleis.DirX * Math.Sin(alpha / 2)) * Sehnen + pos_y) / 100 * -1

                    End If

                End If

                '********************************************************
                ' Gegenrichtung
                If l_signal.ParaOderAnti = 1 Then
                    ' This matches the Fahrtrichtung case, but the base point is shifted to the
                    ' negative side of the normal. With the example above, pos_yy becomes -200 and
                    ' SY becomes 2.
                    pos_yy = _Gleis.PosY - l_signal.Hofs / 2 * _Gleis.NorY
                    pos_xx = _Gleis.PosX - l_signal.Hofs / 2 * _Gleis.NorX
                    pos = l_signal.Position

                    If _Gleis.Kruemmung = 0 Then
                        l_signal.SX = (_Gleis.DirX * pos + pos_xx) / 100
                        l_signal.SY = (_Gleis.DirY * pos + pos_yy) / 100 * -1
                    Else
                        Dim alpha = Math.PI * pos / 180

                        Dim Sehnen = 2 * (pos * _Gleis.Kruemmung) * Math.Sin((alpha / 2))

                        l_signal.SX = ((_Gleis.DirX * Math.Cos(alpha / 2) - _Gleis.DirY * Math.Sin(alpha / 2)) * Sehnen + pos_xx) / 100
                        l_signal.SY = ((_Gleis.DirY * Math.Cos(alpha / 2) + _Gleis.DirX * Math.Sin(alpha / 2)) * Sehnen + pos_yy) / 100 * -1

                    End If
                End If

            Next


        Next


    End Sub

    ''' <summary>
    ''' Writes two marker points per selected signal into SX1, SY1, SX2 and SY2. First it works out
    ''' how much of wirkungsdistanz remains past the signal's own track. Then either both markers go
    ''' on that track, or the walk follows neighbour IDs until the distance runs out. The final
    ''' track's entry direction decides how the positions are measured. In every case the second
    ''' marker lies 280 further along the track from the signal than the first.
    ''' </summary>
    Public Sub Signal_Berechnen_H_Signal(ByVal _Liste_Signale As List(Of Daten_Signal),
                                           ByVal _Liste_Splines As List(Of Daten_Gleis),
                                           ByVal _Markiert As Boolean)

        ' These values are declared once for all signals; distanz and letzter start afresh for
        ' each signal, so one whose track is missing or whose walk ends at the cap gets no markers.
        Dim last_distanz As Single = 0
        Dim ende As Boolean, halt As Boolean
        ' distanz holds the part of wirkungsdistanz still left after the track being measured. A
        ' positive value means the markers lie on a further track.
        Dim distanz As Single
        ' _gleisid is the ID of the track just left. It is compared with the next track's Anfang
        ' to tell at which end that track was entered.
        Dim _gleisid As Integer = 0
        ende = True
        halt = True
        ' n_gleis_id, n_pos_f and letzter hold the walk's result: the track where the distance
        ' runs out, the distance still left on entering it, and whether it was entered at its
        ' start ("Fahrt") or end ("Gegenfahrt").
        Dim n_gleis_id As Integer = 0

        Dim letzter = ""
        Dim n_pos_f As Single = 0

        For Each l_signal In From lsign In _Liste_Signale _
                                        Where lsign.markiert = _Markiert _
                                        Select lsign
            distanz = 0
            letzter = ""

            ' Only the first matching track is used, because of the Exit For below.
            For Each _Gleis In From gleis In _Liste_Splines _
                                    Where gleis.GleisID = l_signal.GleisID And gleis.GleisSystemID = l_signal.GleisSystem _
                                    Select gleis


                If l_signal.GleisSystem = _Gleis.GleisSystemID Then


                    If l_signal.ParaOderAnti = 1 Then


                        If _Gleis.Fahrt = 0 Then
                            halt = False
                        End If

                        ' Toward the end, the own track covers Laenge - Position. With
                        ' wirkungsdistanz 1000, Laenge 800 and Position 300, distanz is 500.
                        ' last_distanz receives the Fahrt neighbour's track ID, which the walk
                        ' looks up by GleisID.
                        distanz = l_signal.wirkungsdistanz - (_Gleis.Laenge - l_signal.Position)
                        last_distanz = _Gleis.Fahrt
                        _gleisid = _Gleis.GleisID
                    Else


                        If _Gleis.Anfang = 0 Then
                            halt = False
                        End If
                        ' Toward the start only Position is covered, so wirkungsdistanz 1000 at
                        ' Position 300 leaves 700 to be found from the Anfang neighbour on.
                        ' Wirkungsdistanz 200 leaves -100, and the markers stay on the own track.
                        distanz = l_signal.wirkungsdistanz - (l_signal.Position)
                        last_distanz = _Gleis.Anfang
                        _gleisid = _Gleis.GleisID
                    End If
                    Exit For

                End If

            Next


            ' Zero counts as reached, so a distance ending exactly at the track's start or end
            ' keeps the markers on the own track.
            If distanz <= 0 Then
                ende = True
            Else
                ende = False
            End If


            If ende = True Then

                'die künftige Haltetafel steht am Anfang des Gleises 
                For Each g In From gleis In _Liste_Splines _
         Where gleis.GleisID = l_signal.GleisID And gleis.GleisSystemID = l_signal.GleisSystem _
         Select gleis

                    ' In this branch, markers are placed only for SG_Typ "SG". For any other type,
                    ' SX1, SY1, SX2 and SY2 keep their previous values.
                    If l_signal.ParaOderAnti = 0 Then
                        If l_signal.SG_Typ = "SG" Then

                            Dim pos_y As Single
                            Dim pos_x As Single
                            Dim pos1, pos2 As Single


                            pos_y = g.PosY + l_signal.Hofs / 2 * g.NorY
                            pos_x = g.PosX + l_signal.Hofs / 2 * g.NorX
                            ' pos1 lies wirkungsdistanz back toward the track start and pos2 lies
                            ' 280 further back. Position 800 and wirkungsdistanz 200 give 600 and
                            ' 320.
                            pos1 = l_signal.Position - l_signal.wirkungsdistanz
                            pos2 = l_signal.Position - l_signal.wirkungsdistanz - 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * pos1 + pos_x) / 100
                                l_signal.SY1 = (g.DirY * pos1 + pos_y) / 100 * -1
                                l_signal.SX2 = (g.DirX * pos2 + pos_x) / 100
                                l_signal.SY2 = (g.DirY * pos2 + pos_y) / 100 * -1
                            Else
                                ' Each marker gets its own angle but uses the same chord and
                                ' half-angle construction as Signal_Berechnen_V_Signal.
                                Dim alphX = Math.PI * pos1 / 180

                                Dim Sehnen1 = 2 * (pos1 * g.Kruemmung) * Math.Sin((alphX / 2))

                                l_signal.SX1 = ((g.DirX * Math.Cos(alphX / 2) - g.DirY * Math.Sin(alphX / 2)) * Sehnen1 + pos_x) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphX / 2) + g.DirX * Math.Sin(alphX / 2)) * Sehnen1 + pos_y) / 100 * -1

                                Dim alphY = Math.PI * pos2 / 180

                                Dim Sehnen2 = 2 * (pos2 * g.Kruemmung) * Math.Sin((alphY / 2))

                                l_signal.SX2 = ((g.DirX * Math.Cos(alphY / 2) - g.DirY * Math.Sin(alphY / 2)) * Sehnen2 + pos_x) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphY / 2) + g.DirX * Math.Sin(alphY / 2)) * Sehnen2 + pos_y) / 100 * -1


                            End If

                        End If
                    End If

                    If l_signal.ParaOderAnti = 1 Then

                        If l_signal.SG_Typ = "SG" Then
                            ''''''' Gegen
                            Dim pos_yy As Single
                            Dim pos_xx As Single
                            Dim posx1, posx2 As Single

                            pos_yy = g.PosY - l_signal.Hofs / 2 * g.NorY
                            pos_xx = g.PosX - l_signal.Hofs / 2 * g.NorX
                            ' Here the markers are measured toward the track end: Position 300 and
                            ' wirkungsdistanz 200 give 500 and 780.
                            posx1 = l_signal.Position + l_signal.wirkungsdistanz
                            posx2 = l_signal.Position + l_signal.wirkungsdistanz + 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * posx1 + pos_xx) / 100
                                l_signal.SY1 = (g.DirY * posx1 + pos_yy) / 100 * -1
                                l_signal.SX2 = (g.DirX * posx2 + pos_xx) / 100
                                l_signal.SY2 = (g.DirY * posx2 + pos_yy) / 100 * -1
                            Else
                                Dim alphaXX = Math.PI * posx1 / 180

                                Dim SehnenXX1 = 2 * (posx1 * g.Kruemmung) * Math.Sin((alphaXX / 2))

                                l_signal.SX1 = ((g.DirX * Math.Cos(alphaXX / 2) - g.DirY * Math.Sin(alphaXX / 2)) * SehnenXX1 + pos_xx) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphaXX / 2) + g.DirX * Math.Sin(alphaXX / 2)) * SehnenXX1 + pos_yy) / 100 * -1

                                Dim alphaYY = Math.PI * posx2 / 180

                                Dim SehnenXX2 = 2 * (posx2 * g.Kruemmung) * Math.Sin((alphaYY / 2))

                                l_signal.SX2 = ((g.DirX * Math.Cos(alphaYY / 2) - g.DirY * Math.Sin(alphaYY / 2)) * SehnenXX2 + pos_xx) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphaYY / 2) + g.DirX * Math.Sin(alphaYY / 2)) * SehnenXX2 + pos_yy) / 100 * -1
                            End If

                        End If
                    End If


                Next


            Else


                Dim letzter_zwischen = ""
                Dim pos_f As Single = 0

                ' counter caps the walk at 100 passes. Each pass covers at most one track, and
                ' only when the next ID is found.
                Dim counter As Integer = 0

                ' Each pass steps onto the track whose GleisID equals last_distanz. When no such
                ' track exists in the system, the pass changes nothing and only counter advances.
                Do
                    For Each g In From gleis In _Liste_Splines _
                          Where gleis.GleisID = last_distanz And gleis.GleisSystemID = l_signal.GleisSystem _
                          Select gleis

                        For Each gg In From gleis In _Liste_Splines _
                        Where gleis.GleisID = last_distanz And gleis.GleisSystemID = l_signal.GleisSystem _
                        Select gleis

                            ' A track whose Anfang points back to the track just left was entered
                            ' at its start; otherwise it counts as entered at its end. That choice
                            ' also decides which neighbour is visited next.
                            If gg.Anfang = _gleisid Then
                                letzter_zwischen = "Fahrt"
                            Else
                                letzter_zwischen = "Gegenfahrt"
                            End If

                            ' pos_f keeps the distance left before this track's length is taken
                            ' off. If the distance runs out here, that is how far into the track
                            ' the marker lies.
                            pos_f = distanz

                            If letzter_zwischen = "Fahrt" Then
                                last_distanz = g.Fahrt
                            Else
                                last_distanz = g.Anfang
                            End If

                            _gleisid = g.GleisID

                            ' Example: with 700 left, track A of Laenge 500 entered at its start
                            ' leaves 200, and the walk moves on to A.Fahrt. Track B of Laenge 400
                            ' entered at its end then gives -200, so n_pos_f is 200, n_gleis_id is
                            ' B and letzter is "Gegenfahrt".
                            distanz = distanz - g.Laenge
                            If distanz <= 0 Then
                                n_pos_f = pos_f
                                n_gleis_id = g.GleisID
                                letzter = letzter_zwischen
                                ' Exit Do leaves both For Each loops and the Do at once.
                                Exit Do
                            End If
                            Exit For

                        Next


                    Next

                    counter = counter + 1

                    If counter = 100 Then

                        Exit Do
                    End If


                Loop


                'Letzes gleis ---------------------------------


                If letzter = "Fahrt" Then


                    ' The track where the walk stopped is looked up again by n_gleis_id within the
                    ' signal's GleisSystem.
                    For Each g In From gleis In _Liste_Splines _
                  Where gleis.GleisID = n_gleis_id And gleis.GleisSystemID = l_signal.GleisSystem _
                  Select gleis

                        If l_signal.ParaOderAnti = 0 Then


                            Dim pos_y As Single
                            Dim pos_x As Single
                            Dim pos1, pos2 As Single


                            pos_y = g.PosY + l_signal.Hofs / 2 * g.NorY
                            pos_x = g.PosX + l_signal.Hofs / 2 * g.NorX

                            ' The track was entered at its start, so n_pos_f is already the
                            ' position from the start, and the second marker lies 280 further on.
                            pos1 = n_pos_f
                            pos2 = n_pos_f + 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * pos1 + pos_x) / 100
                                l_signal.SY1 = (g.DirY * pos1 + pos_y) / 100 * -1
                                l_signal.SX2 = (g.DirX * pos2 + pos_x) / 100
                                l_signal.SY2 = (g.DirY * pos2 + pos_y) / 100 * -1
                            Else
                                ' On a curve, alphX = Kruemmung * pos1 is the angle in radians
                                ' passed to Sin, and mod1 = pos1 / alphX equals 1 / Kruemmung.
                                ' mod1a takes half of Hofs off that radius, and the chord 2 *
                                ' mod1a * sin(alphX/2) is laid along the direction rotated by
                                ' alphX/2. Example: Kruemmung 0.001, pos1 500 and Hofs 400 give
                                ' alphX 0.5, mod1 1000, mod1a 800 and Sehnen of about 395.8.
                                Dim alphX = g.Kruemmung * pos1

                                Dim mod1 = pos1 / alphX

                                Dim mod1a = mod1 - l_signal.Hofs / 2


                                Dim Sehnen1 = 2 * (mod1a) * Math.Sin((alphX / 2))


                                l_signal.SX1 = ((g.DirX * Math.Cos(alphX / 2) - g.DirY * Math.Sin(alphX / 2)) * Sehnen1 + pos_x) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphX / 2) + g.DirX * Math.Sin(alphX / 2)) * Sehnen1 + pos_y) / 100 * -1

                                Dim alphY = g.Kruemmung * pos2

                                Dim mod2 = pos2 / alphY


                                Dim mod2a = mod2 - l_signal.Hofs / 2

                                Dim Sehnen2 = 2 * (mod2a) * Math.Sin((alphY / 2))


                                l_signal.SX2 = ((g.DirX * Math.Cos(alphY / 2) - g.DirY * Math.Sin(alphY / 2)) * Sehnen2 + pos_x) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphY / 2) + g.DirX * Math.Sin(alphY / 2)) * Sehnen2 + pos_y) / 100 * -1


                            End If


                        End If

                        If l_signal.ParaOderAnti = 1 Then


                            Dim pos_y As Single
                            Dim pos_x As Single
                            Dim pos1, pos2 As Single


                            ' For ParaOderAnti 1, half of Hofs is subtracted along the normal
                            ' instead of added.
                            pos_y = g.PosY - l_signal.Hofs / 2 * g.NorY
                            pos_x = g.PosX - l_signal.Hofs / 2 * g.NorX

                            pos1 = n_pos_f
                            pos2 = n_pos_f + 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * pos1 + pos_x) / 100
                                l_signal.SY1 = (g.DirY * pos1 + pos_y) / 100 * -1
                                l_signal.SX2 = (g.DirX * pos2 + pos_x) / 100
                                l_signal.SY2 = (g.DirY * pos2 + pos_y) / 100 * -1
                            Else
                                Dim alphX = g.Kruemmung * pos1

                                Dim mod1 = pos1 / alphX

                                ' The radius gains half of Hofs here instead of losing it.
                                Dim mod1a = mod1 + l_signal.Hofs / 2

                                Dim Sehnen1 = 2 * (mod1a) * Math.Sin((alphX / 2))

                                l_signal.SX1 = ((g.DirX * Math.Cos(alphX / 2) - g.DirY * Math.Sin(alphX / 2)) * Sehnen1 + pos_x) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphX / 2) + g.DirX * Math.Sin(alphX / 2)) * Sehnen1 + pos_y) / 100 * -1


                                Dim alphY = g.Kruemmung * pos2

                                Dim mod2 = pos2 / alphY

                                Dim mod2a = mod2 + l_signal.Hofs / 2

                                Dim Sehnen2 = 2 * (mod2a) * Math.Sin((alphY / 2))

                                l_signal.SX2 = ((g.DirX * Math.Cos(alphY / 2) - g.DirY * Math.Sin(alphY / 2)) * Sehnen2 + pos_x) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphY / 2) + g.DirX * Math.Sin(alphY / 2)) * Sehnen2 + pos_y) / 100 * -1


                            End If

                        End If
                    Next

                End If

                ' For a track entered at its end, n_pos_f counts from that end. Laenge - n_pos_f
                ' gives the position from the start, and the second marker lies 280 closer to the
                ' start. With Laenge 400 and n_pos_f 200, the markers sit at 200 and -80.
                If letzter = "Gegenfahrt" Then

                    For Each g In From gleis In _Liste_Splines _
                    Where gleis.GleisID = n_gleis_id And gleis.GleisSystemID = l_signal.GleisSystem _
                    Select gleis

                        If l_signal.ParaOderAnti = 0 Then

                            Dim pos_xx As Single
                            Dim posxx1, posxx2 As Single
                            Dim pos_yy As Single


                            pos_yy = g.PosY + l_signal.Hofs / 2 * g.NorY
                            pos_xx = g.PosX + l_signal.Hofs / 2 * g.NorX
                            posxx1 = g.Laenge - n_pos_f
                            posxx2 = g.Laenge - n_pos_f - 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * posxx1 + pos_xx) / 100
                                l_signal.SY1 = (g.DirY * posxx1 + pos_yy) / 100 * -1
                                l_signal.SX2 = (g.DirX * posxx2 + pos_xx) / 100
                                l_signal.SY2 = (g.DirY * posxx2 + pos_yy) / 100 * -1
                            Else
                                ' This curve case takes its angle from the position read as
                                ' degrees, as Signal_Berechnen_V_Signal does.
                                Dim alphaX = Math.PI * posxx1 / 180

                                Dim Sehnen1 = 2 * (posxx1 * g.Kruemmung) * Math.Sin((alphaX / 2))

                                l_signal.SX1 = ((g.DirX * Math.Cos(alphaX / 2) - g.DirY * Math.Sin(alphaX / 2)) * Sehnen1 + pos_xx) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphaX / 2) + g.DirX * Math.Sin(alphaX / 2)) * Sehnen1 + pos_yy) / 100 * -1


                                Dim alphaY = Math.PI * posxx2 / 180

                                Dim Sehnen2 = 2 * (posxx2 * g.Kruemmung) * Math.Sin((alphaY / 2))

                                l_signal.SX2 = ((g.DirX * Math.Cos(alphaY / 2) - g.DirY * Math.Sin(alphaY / 2)) * Sehnen2 + pos_xx) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphaY / 2) + g.DirX * Math.Sin(alphaY / 2)) * Sehnen2 + pos_yy) / 100 * -1

                            End If

                        End If


                        If l_signal.ParaOderAnti = 1 Then

                            Dim pos_xxx As Single
                            Dim posxxx1, posxxx2 As Single
                            Dim pos_yyy As Single


                            pos_yyy = g.PosY + l_signal.Hofs / 2 * g.NorY
                            pos_xxx = g.PosX + l_signal.Hofs / 2 * g.NorX
                            posxxx1 = g.Laenge - n_pos_f
                            posxxx2 = g.Laenge - n_pos_f - 280

                            If g.Kruemmung = 0 Then
                                l_signal.SX1 = (g.DirX * posxxx1 + pos_xxx) / 100
                                l_signal.SY1 = (g.DirY * posxxx1 + pos_yyy) / 100 * -1
                                l_signal.SX2 = (g.DirX * posxxx2 + pos_xxx) / 100
                                l_signal.SY2 = (g.DirY * posxxx2 + pos_yyy) / 100 * -1
                            Else
                                ' This curve case uses the Kruemmung-based angle and the 1 /
                                ' Kruemmung radius of the Fahrt branch, with half of Hofs added to
                                ' the radius.
                                Dim alphaX = g.Kruemmung * posxxx1

                                Dim mod1 = posxxx1 / alphaX

                                Dim mod1a = mod1 + l_signal.Hofs / 2

                                Dim Sehnen1 = 2 * (mod1a) * Math.Sin((alphaX / 2))

                                l_signal.SX1 = ((g.DirX * Math.Cos(alphaX / 2) - g.DirY * Math.Sin(alphaX / 2)) * Sehnen1 + pos_xxx) / 100
                                l_signal.SY1 = ((g.DirY * Math.Cos(alphaX / 2) + g.DirX * Math.Sin(alphaX / 2)) * Sehnen1 + pos_yyy) / 100 * -1


                                Dim alphaY = g.Kruemmung * posxxx2

                                Dim mod2 = posxxx2 / alphaY

                                Dim mod2a = mod2 + l_signal.Hofs / 2

                                Dim Sehnen2 = 2 * (mod2a) * Math.Sin((alphaY / 2))

                                l_signal.SX2 = ((g.DirX * Math.Cos(alphaY / 2) - g.DirY * Math.Sin(alphaY / 2)) * Sehnen2 + pos_xxx) / 100
                                l_signal.SY2 = ((g.DirY * Math.Cos(alphaY / 2) + g.DirX * Math.Sin(alphaY / 2)) * Sehnen2 + pos_yyy) / 100 * -1
                            End If

                        End If

                    Next


                End If

            End If


        Next

    End Sub


#End Region

End Class
