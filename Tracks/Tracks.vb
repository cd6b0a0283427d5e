' Helper routines for a track editor that work on shared lists of track splines, buildings,
' collectors, signals, contacts and sounds passed in by the caller. ImmoIDXuGleiszuordnen writes
' building and collector IDs onto track splines, and DKW_Analyse later reads the spline's ImmoIDX,
' so the first must run before the second. The position routines turn a distance along a straight
' or curved spline into drawing coordinates, always by dividing world units by 100 and negating Y.
' The remaining functions look up names by ID, create missing sound entries, or derive the next
' free number from the largest one in a list.
Partial Public Class Tracks


    Dim Rot As Integer = 250
    Dim Gruen As Integer = 0
    Dim Blau As Integer = 0

    ''' <summary>
    ''' Declares the ANSI Windows API that reads a key's value from a section of an INI file into a
    ''' string buffer and returns the number of characters copied.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpSchlüsselName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    Public Sub DannEinstellen(_Woher, _Wohin)


    End Sub

    'ImmobilienIDX den einzelnen Spline zuweisen
    Public Sub ImmoIDXuGleiszuordnen(_GL As List(Of Daten_Gleis), _IM As List(Of Daten_GO_Immobilie), _KL As List(Of Daten_Kollektor))

        ' For each building of type Moko, every track in its matching collector gets that
        ' building's ImmoIdx and the collector's ID. If several buildings share one collector, the
        ' last one wins. Tracks reached by no such building keep their old values.
        For Each Immobilie In (From IM In _IM Where IM.Typ = ImmoTyp.Moko)
            For Each Kollektor In (From KL In _KL Where KL.ID = Immobilie.kollektorID)
                For Each KollektorGleis In Kollektor.Gleis
                    For Each GleisID In (From GL In _GL Where GL.gleisID = KollektorGleis.gleisID)
                        GleisID.ImmoIDX = Immobilie.ImmoIdx
                        GleisID.KollektorID = Kollektor.ID
                    Next
                Next
            Next
        Next
    End Sub


    'Berechnet für jeden Spline den Startpunkt und den Endpunkt
    Public Sub GL_FS_Berechnen(_GL As List(Of Daten_Gleis), _ER As List(Of Daten_Signal), _Index As Integer)
        Dim _Direction As String = ""
        ' Signals with an empty Route are skipped, but every remaining signal's Route must contain
        ' position _Index or the lookup throws.
        For Each _ER1 In (From ER In _ER Where ER.Route.Count > 0)
            ' Start is the distance along the first track where the segment begins, and StopS is
            ' the distance along the last track where it ends. Tracks and TracksDir are read as
            ' parallel lists.
            Dim _Z_Punkt As Single = _ER1.Route(_Index).Start
            Dim _S_Punkt As Single = _ER1.route(_Index).StopS
            For t As Integer = 0 To _ER1.Route(_Index).Tracks.Count - 1

                Dim _ID1 As Integer = _ER1.Route(_Index).Tracks(t)
                Dim _Dir As Integer = _ER1.Route(_Index).TracksDir(t)

                For Each ER In (From gl In _GL Where gl.gleisID = _ID1)
                    'Startpunkt
                    If _Dir = 1 Then
                        ' By default the whole spline from SX/SY to ZX/ZY is used, and only the
                        ' first and last tracks are trimmed. With a single track, t is both 0 and
                        ' the last index, so both ends are trimmed.
                        ER.SX1 = ER.SX
                        ER.SY1 = ER.SY
                        ER.SX2 = ER.ZX
                        ER.SY2 = ER.ZY

                        Dim Xc As Single
                        Dim Yc As Single

                        If t = 0 Then
                            If ER.Kruemmung = 0.0 Then
                                ' On a straight spline the point is Pos plus Dir times the
                                ' distance. For example, Pos (1000,500), Dir (1,0) and distance
                                ' 300 give 1300,500, which is stored as 13 and -5.
                                Xc = ER.DirX * _Z_Punkt + ER.PosX
                                Yc = ER.DirY * _Z_Punkt + ER.PosY
                                ER.SX1 = Xc / 100
                                ER.SY1 = Yc / 100 * -1
                            Else
                                ' On a curve the turn angle is the curvature times the arc length,
                                ' and the radius is 1/curvature. The point lies at the chord
                                ' length 2r·sin(W/2) along Dir rotated by W/2. For example,
                                ' curvature 0.001 and distance 1570.8 give W=π/2, r=1000 and chord
                                ' 1414.2; Dir (1,0) rotated 45° then yields an offset of
                                ' (1000,1000).
                                Dim _W As Single = ER.Kruemmung * _Z_Punkt
                                Dim _L As Single = 1 / ER.Kruemmung
                                Dim _Tx As Single = (2 * _L * Math.Sin(_W / 2))
                                Dim Nx As Single = (((ER.DirX * Math.Cos(_W / 2)) - (ER.DirY * Math.Sin(_W / 2))) * _Tx + ER.PosX) / 100
                                Dim Ny As Single = (((ER.DirY * Math.Cos(_W / 2)) + (ER.DirX * Math.Sin(_W / 2))) * _Tx + ER.PosY) / 100
                                ER.SX1 = Nx
                                ER.SY1 = Ny * -1
                            End If
                        End If

                        'Endpunkt

                        If t = _ER1.Route(_Index).Tracks.Count - 1 Then
                            If ER.Kruemmung = 0.0 Then
                                ' Same straight-line formula as for the start, with the division
                                ' by 100 applied to each term separately.
                                ER.SX2 = (_S_Punkt / 100 * ER.DirX) + ER.PosX / 100
                                ER.SY2 = ((_S_Punkt / 100 * ER.DirY) + ER.PosY / 100) * -1
                            Else
                                Dim _W As Single = ER.Kruemmung * _S_Punkt
                                Dim _L As Single = 1 / ER.Kruemmung
                                Dim _Tx As Single = (2 * _L * Math.Sin(_W / 2))
                                Dim Nx As Single = (((ER.DirX * Math.Cos(_W / 2)) - (ER.DirY * Math.Sin(_W / 2))) * _Tx + ER.PosX) / 100
                                Dim Ny As Single = (((ER.DirY * Math.Cos(_W / 2)) + (ER.DirX * Math.Sin(_W / 2))) * _Tx + ER.PosY) / 100
                                ER.SX2 = Nx
                                ER.SY2 = Ny * -1
                            End If
                        End If
                    End If

                    ' Direction values other than 0 or 1 leave the track untouched. Start trimming
                    ' here is identical to direction 1.
                    If _Dir = 0 Then
                        'Startpunkt
                        ER.SX1 = ER.SX
                        ER.SY1 = ER.SY
                        ER.SX2 = ER.ZX
                        ER.SY2 = ER.ZY

                        Dim Xc As Single
                        Dim Yc As Single


                        If t = 0 Then
                            If ER.Kruemmung = 0 Then
                                Xc = ER.DirX * _Z_Punkt + ER.PosX
                                Yc = ER.DirY * _Z_Punkt + ER.PosY
                                ER.SX1 = Xc / 100
                                ER.SY1 = Yc / 100 * -1
                            Else
                                Dim _W As Single = ER.Kruemmung * _Z_Punkt
                                Dim _L As Single = 1 / ER.Kruemmung
                                Dim _Tx As Single = (2 * _L * Math.Sin(_W / 2))
                                Dim Nx As Single = (((ER.DirX * Math.Cos(_W / 2)) - (ER.DirY * Math.Sin(_W / 2))) * _Tx + ER.PosX) / 100
                                Dim Ny As Single = (((ER.DirY * Math.Cos(_W / 2)) + (ER.DirX * Math.Sin(_W / 2))) * _Tx + ER.PosY) / 100
                                ER.SX1 = Nx
                                ER.SY1 = Ny * -1
                            End If
                        End If

                        'Endpunkt

                        If t = _ER1.Route(_Index).Tracks.Count - 1 Then
                            If ER.Kruemmung = 0 Then
                                ' For a straight last track in this direction, the segment runs
                                ' from the stop distance to the spline's full length Laenge. With
                                ' a single track, this overwrites the start point trimmed above.
                                ' The curved case only moves the end point.
                                ER.SX1 = (_S_Punkt / 100 * ER.DirX) + ER.PosX / 100
                                ER.SY1 = ((_S_Punkt / 100 * ER.DirY) + ER.PosY / 100) * -1
                                ER.SX2 = (ER.Laenge / 100 * ER.DirX) + ER.PosX / 100
                                ER.SY2 = ((ER.Laenge / 100 * ER.DirY) + ER.PosY / 100) * -1
                            Else
                                Dim _W As Single = ER.Kruemmung * _S_Punkt
                                Dim _L As Single = 1 / ER.Kruemmung
                                Dim _Tx As Single = (2 * _L * Math.Sin(_W / 2))
                                Dim Nx As Single = (((ER.DirX * Math.Cos(_W / 2)) - (ER.DirY * Math.Sin(_W / 2))) * _Tx + ER.PosX) / 100
                                Dim Ny As Single = (((ER.DirY * Math.Cos(_W / 2)) + (ER.DirX * Math.Sin(_W / 2))) * _Tx + ER.PosY) / 100
                                ER.SX2 = Nx
                                ER.SY2 = Ny * -1
                            End If
                        End If
                    End If
                Next


            Next
        Next
    End Sub

    'Sucht den Sound in der Liste mit den im Signal eingetragenen Sound. 
    Public Function Sound_Setzen(_Name As String, _LS As List(Of Daten_Routen_Sound)) As Integer
        ' Returns the ID of the sound with the given name, taking the last match if names repeat.
        ' Otherwise it appends a new entry to the caller's list and returns that entry's ID.
        Dim KeyID As Integer = 0
        Dim SoundID As Integer = 0
        Dim Treffer As Boolean = False
        'Erst mal suchen, ob der Sound in der Liste schon vorhanden ist und gleich ID mitnehmen, wenn ja.
        For Each Sound In (From CB In _LS Where CB.Name = _Name)
            Treffer = True
            KeyID = Sound.ID
        Next

        'Wenn nicht gefunden, dann neu erzeugen und der Liste hinzufügen
        If Treffer = False Then
            'Erst die Groesste Key_ID finden und einen höher nehmen
            KeyID = 1
            ' New ID is the largest positive ID plus one, or 1 if there is none. For example, IDs
            ' 2, 5 and 3 give 6. Entries with ID 0 or less are ignored.
            For Each EinSound In (From CB In _LS Where CB.ID > 0)
                If EinSound.ID > SoundID Then
                    SoundID = EinSound.ID
                    KeyID = SoundID + 1
                End If
            Next

            'Jetzt Sound neu erzeugen
            Dim Temp As New Daten_Routen_Sound
            Temp.ID = KeyID
            Temp.Name = _Name
            Temp.zuLoeschen = False
            Temp.BereitsGespeichert = False
            Temp.Markiert = False
            _LS.Add(Temp)
        End If
        
        Return KeyID
    End Function

    'Gibt den Soundnamen für das eingetragene Signal zurück
    Public Function Sound_Holen(_ER As Daten_KP, _LS As List(Of Daten_Routen_Sound)) As String
        Dim _Name As String = ""
        ' Returns an empty string when no sound has the signal's Sound ID. Otherwise the name of
        ' the last match, upper-cased.
        For Each Sound In (From CB In _LS Where CB.ID = _ER.Sound)
            _Name = Sound.Name
        Next
        Return UCase(_Name)
    End Function

    'Sucht nach der Groessten KontaktID und zählt diese um 1 hoch um eine neue ID zu bekommen
    Public Function KontaktNummerSuchen(_Liste_Kontakte As List(Of Daten_KP)) As Integer
        ' Returns the largest KontaktNr plus one. Contacts 3 and 7 give 8, and an empty list or
        ' all numbers ≤ 0 give 1.
        Dim NeuID As Integer = 0
        For Each Kontakt In _Liste_Kontakte
            If Kontakt.KontaktNr > NeuID Then
                NeuID = Kontakt.KontaktNr
            End If
        Next
        Return NeuID + 1
    End Function

    'Berechnet die Position des Signals auf dem Splin abhängig von der Entfernung vom Startpunkt des Splines
    Public Function PositionKPBerechnen(_DS As Daten_KP, _Liste_Splines As List(Of Daten_Gleis)) As Daten_KP

        ' Only the spline whose gleisID matches the contact's GleisID is used. If none matches,
        ' _DS comes back without its coordinates changed. NorX and NorY are read but do not enter
        ' the result.
        For Each EinSpline In (From GL In _Liste_Splines Where GL.gleisID = _DS.GleisID)
            Dim DirX As Single = EinSpline.DirX
            Dim DirY As Single = EinSpline.DirY
            Dim NorX As Single = EinSpline.NorX
            Dim NorY As Single = EinSpline.NorY
            Dim PosX As Single = EinSpline.PosX
            Dim PosY As Single = EinSpline.PosY
            Dim Kruemmung As Single = EinSpline.Kruemmung
            Dim Wert As Single
            Dim xx As Single
            Dim Xc, Yc, radius, bogenlaenge, Nx, Ny As Single
            If Kruemmung = 0 Then
                xx = DirX * _DS.Position + PosX
                Yc = DirY * _DS.Position + PosY
                _DS.SX = xx / 100
                _DS.SY = Yc / 100 * -1
                ' SX1/SY1 and SX2/SY2 are points 200 world units before and after the contact,
                ' computed with the same formulas and not clamped to the spline. For example, Pos
                ' (0,0), Dir (0,1) and Position 500 give SY=-5, SY1=-3 and SY2=-7.
                Wert = _DS.Position - 200
                xx = DirX * Wert + PosX
                Yc = DirY * Wert + PosY
                _DS.SX1 = xx / 100
                _DS.SY1 = Yc / 100 * -1
                Wert = _DS.Position + 200
                xx = DirX * Wert + PosX
                Yc = DirY * Wert + PosY
                _DS.SX2 = xx / 100
                _DS.SY2 = Yc / 100 * -1
            Else
                ' Same chord construction as in GL_FS_Berechnen, evaluated at Position, then
                ' Position-200, then Position+200.
                bogenlaenge = Kruemmung * _DS.Position
                radius = 1 / Kruemmung
                Xc = 2 * radius * Math.Sin(bogenlaenge / 2)
                Nx = (((DirX * Math.Cos(bogenlaenge / 2)) - (DirY * Math.Sin(bogenlaenge / 2))) * Xc + PosX) / 100
                Ny = (((DirY * Math.Cos(bogenlaenge / 2)) + (DirX * Math.Sin(bogenlaenge / 2))) * Xc + PosY) / 100
                _DS.SX = Nx
                _DS.SY = Ny * -1
                bogenlaenge = Kruemmung * (_DS.Position - 200)
                Xc = 2 * radius * Math.Sin(bogenlaenge / 2)
                Nx = (((DirX * Math.Cos(bogenlaenge / 2)) - (DirY * Math.Sin(bogenlaenge / 2))) * Xc + PosX) / 100
                Ny = (((DirY * Math.Cos(bogenlaenge / 2)) + (DirX * Math.Sin(bogenlaenge / 2))) * Xc + PosY) / 100
                _DS.SX1 = Nx
                _DS.SY1 = Ny * -1
                bogenlaenge = Kruemmung * (_DS.Position + 200)
                Xc = 2 * radius * Math.Sin(bogenlaenge / 2)
                Nx = (((DirX * Math.Cos(bogenlaenge / 2)) - (DirY * Math.Sin(bogenlaenge / 2))) * Xc + PosX) / 100
                Ny = (((DirY * Math.Cos(bogenlaenge / 2)) + (DirX * Math.Sin(bogenlaenge / 2))) * Xc + PosY) / 100
                _DS.SX2 = Nx
                _DS.SY2 = Ny * -1
            End If
        Next

        Return _DS
    End Function

    ''' <summary>
    ''' Fills a double-slip switch track with data from its building and collector. Gleis IDs are
    ''' appended to ListeDKWGleise without clearing it first, so repeated calls on the same object
    ''' add duplicates.
    ''' </summary>
    Public Function DKW_Analyse(DS As Daten_Gleis,
                                _Liste_Splines As List(Of Daten_Gleis),
                                _Liste_Immobilien As List(Of Daten_GO_Immobilie),
                                _Liste_Kollektoren As List(Of Daten_Kollektor)) As Daten_Gleis

        ' DS.ImmoIDX (set by ImmoIDXuGleiszuordnen) finds the building with that ImmoIdx.
        For Each Immos In (From IM In _Liste_Immobilien Where IM.ImmoIdx = DS.ImmoIDX)
            DS.ImmoIDX = Immos.ImmoIdx
            DS.KollektorID = Immos.kollektorID
            DS.DKWType = Immos.DKWType
            DS.WeichenstellungDKW = Immos.weichenstellung
            DS.SXT = Immos.SX
            DS.SYT = Immos.SY
        Next

        ' Uses the KollektorID just copied from the building, so it takes effect only when a
        ' building matched above or the field was already set.
        For Each EinKollektor In (From KL In _Liste_Kollektoren Where KL.ID = DS.KollektorID)
            Dim Anzahl As Integer = EinKollektor.Gleis.Count
            For i As Integer = 0 To Anzahl - 1
                DS.ListeDKWGleise.Add(EinKollektor.Gleis(i).gleisID)
            Next
        Next

        Return DS
    End Function

    'Such den Namen der Route anhand der Nummer
    Public Function RMNameSuchen(_Wo As List(Of Daten_ZV), _RT_NR As Integer) As String
        ' "Alle" is returned when no entry has that ZugId. Otherwise the name of the last match is
        ' returned.
        Dim _Name As String = "Alle"
        For Each RMName In (From RM In _Wo Where RM.ZugId = _RT_NR)
            _Name = RMName.name
        Next
        Return _Name
    End Function

    'Such den Namen der Route anhand der Nummer
    Public Function RTNameSuchen(_Wo As List(Of Daten_Routen_Sound), _RT_NR As Integer) As String
        ' Same lookup against sound entries by ID, again defaulting to "Alle".
        Dim _Name As String = "Alle"
        For Each RTName In (From RT In _Wo Where RT.ID = _RT_NR)
            _Name = RTName.Name
        Next
        Return _Name
    End Function

    'Sucht nach der Groessten Kontaktziel (Beep) oder ZEILE (Beep)
    Public Function Groesstes_Kontaktziel_Suchen(_Was As Object, _StartWert As Integer) As Object
        ' _Was is late-bound, so it must be enumerable and each element must expose Kontaktziel.
        ' Returns the larger of _StartWert and the largest target, plus one. For example, start 0
        ' with targets 4 and 9 gives 10.
        Dim NeuID As Integer = _StartWert
        For Each _Kontakt_ID In _Was
            If _Kontakt_ID.Kontaktziel > NeuID Then
                NeuID = _Kontakt_ID.kontaktziel
            End If
        Next
        Return NeuID + 1
    End Function

    ''' <summary>
    ''' Unlike Groesstes_Kontaktziel_Suchen, this returns the maximum itself without adding one. For
    ''' example, start 10 with keys 3 and 8 gives 10.
    ''' </summary>
    Public Function Groesste_KeyID_Suchen(_Was As Object, _StartWert As Integer) As Object
        Dim ID As Integer = _StartWert
        For Each _KeyID In _Was
            If _KeyID.Key_ID > ID Then
                ID = _KeyID.Key_ID
            End If
        Next
        Return ID
    End Function

    'Sucht den Wert für die Index Position aus der Daten_Gleis Klasse
    Public Function Index_Suchen(ER1 As Daten_Gleis, _Wo As List(Of Daten_Signal)) As Integer
        ' Starts at -1 and adds one per signal, so the result is the list's count minus one: 3
        ' signals give 2, and an empty list gives -1.
        Dim Wert As Integer = -1
        For Each WerteBuch In (From U In _Wo)

            Wert += 1
        Next
        Return Wert
    End Function

End Class
