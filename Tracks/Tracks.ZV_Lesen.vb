' ZV_Lesen turns the Zugverband element at a given index under Fuhrpark into a Daten_ZV, with one
' Daten_RM per Rollmaterial child. Each Daten_RM carries its optional Zugmaschine drive data,
' Modell axles and AxisPreset value tables. Decimal attributes are converted to the current
' culture before parsing. Model details are loaded through Modell_Auswerten only when the caller
' asks for everything. The method then looks up the Gleisort track in _Gleise and derives three
' screen points on it: the position itself and points 200 units behind and ahead of it.
Imports System.Math
Partial Public Class Tracks

    Function ZV_Lesen(ByVal _XE As XElement, ByVal _Index As Integer, ByVal Woher As Object, ByVal _ResourcenPfad As String, ByVal _AllesLesen As Boolean, ByVal _ZuSuchen As String, ByVal _Kamera As Boolean, ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer, ByVal _Gleise As List(Of Daten_Gleis), ByVal _VonPictureScannerAufgerufen As Boolean)
        Dim RM_lok As Daten_RM
        Dim me_zv As Daten_ZV
        Dim z, _Anz, _AnzAp, _AnzEp As Integer
        Dim _ModellDetailsAlt As Object
        ' Formatting 0 as "0.0" in the current culture puts the decimal separator at index 1. Each
        ' numeric attribute has "." replaced by it, because CSng parses by culture. For example,
        ' "12.5" becomes "12,5" under a comma culture.
        Dim _I As Char = String.Format("{0:0.0}", 0).Chars(1)

        ' The colour comes from the caller. The flags start as shown, unmarked, not marked for
        ' deletion and already saved, since the data comes straight from the file.
        me_zv = New Daten_ZV
        me_zv.Rot = _Rot
        me_zv.Gruen = _Gruen
        me_zv.Blau = _Blau
        me_zv.Markiert = False
        me_zv.Anzeigen = True
        me_zv.Loeschmarkierung = False
        me_zv.Gespeichert = True

        ' Every read walks the full path from _XE again.
        ' Elements("Fuhrpark").Elements("Zugverband") merges the Zugverband children of all
        ' Fuhrpark elements, so _Index counts across them in document order.
        me_zv.ZugId = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@ZugID)
        me_zv.Geschwindigkeit = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@Geschwindigkeit, ".", _I))
        me_zv.autopilot = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@autopilot)
        me_zv.sollgeschwindigkeit = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@sollgeschwindigkeit, ".", _I))
        me_zv.sollgeschwindigkeit_kp = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@sollgeschwindigkeit_kp, ".", _I))
        me_zv.wirkungsdistanz = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@wirkungsdistanz, ".", _I))
        me_zv.kupplungvorn = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@kupplungvorn)
        me_zv.kupplunghinten = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@kupplunghinten)
        me_zv.Route = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@Route)
        me_zv.LastDir = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@LastDir)
        me_zv.clsid = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@clsid
        me_zv.name = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@name
        me_zv.Hide = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@Hide)

        If Not me_zv.name = _ZuSuchen And Not _Kamera Then
        End If
        If _Kamera Then
        End If

        me_zv.LightStat = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).@LightStat)

        ' The Gleisort child holds the track reference. Its parameter is the distance along that
        ' track, which the positioning step at the end uses.
        me_zv.GleisSystemID = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Gleisort").@gleissystemID)
        me_zv.GleisID = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Gleisort").@gleisID)
        me_zv.parameter = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Gleisort").@parameter, ".", _I))
        me_zv.ausrichtung = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Gleisort").@ausrichtung)

        _Anz = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial").Count

        ' The loop bound is evaluated once when the loop starts. Reusing _Anz for gear and axle
        ' counts further down therefore does not change how many Rollmaterial elements are read.
        For z = 0 To _Anz - 1
            RM_lok = New Daten_RM
            RM_lok.clsid = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@clsid
            RM_lok.ausrichtung = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@ausrichtung)
            RM_lok.bremsung = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@bremsung, ".", _I))
            RM_lok.Flags = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@Flags)
            RM_lok.Masse = CInt(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@Masse, ".", _I))
            RM_lok.Reibung = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@Reibung, ".", _I))
            RM_lok.maxbremsung = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@maxbremsung, ".", _I))
            RM_lok.vUeberhang = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@vUeberhang, ".", _I))
            RM_lok.hUeberhang = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@hUeberhang, ".", _I))
            RM_lok.TotalDist = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@TotalDist, ".", _I))
            RM_lok.name = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@name
            RM_lok.typ = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@typ

            RM_lok.LightStat = CSng(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@LightStat)
            RM_lok.Hook = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@Hook)
            RM_lok.RollIdx = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@RollIdx)
            RM_lok.ActCabin = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@ActCabin)
            RM_lok.ImmoIdx = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@ImmoIdx)
            RM_lok.zuStellung = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@zuStellung)
            RM_lok.Wartender = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).@Wartender)

            If _AllesLesen Then
                ' The model is only analysed on a full read; otherwise ModellDetails is left
                ' unset. The path is a plain concatenation, so any separator must already be part
                ' of _ResourcenPfad or typ.
                _ModellDetailsAlt = Modell_Auswerten(Woher, _ResourcenPfad & RM_lok.typ, 500, _VonPictureScannerAufgerufen)
                RM_lok.ModellDetails = _ModellDetailsAlt
            End If

            ' The drive data is optional. Any exception while reading it skips the rest of this
            ' block. Because RM_ZM is added to RM_lok.Zugmaschine only as the last step, no
            ' half-filled entry is kept.
            Try

                Dim RM_ZM As New Daten_Zugmaschine

                RM_ZM.leistung = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).@leistung)
                RM_ZM.gang = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).@gang)
                Dim RM_M As New Daten_Motor
                RM_M.leistung = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Motor")(0).@leistung)
                RM_M.u1 = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Motor")(0).@u1)
                RM_M.u2 = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Motor")(0).@u2)
                RM_M.u3 = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Motor")(0).@u3)
                ' Exactly one Motor and one Getriebe are read, from the first element of each.
                RM_ZM.Motor.Add(RM_M)
                Dim RM_G As New Daten_Getriebe
                RM_G.treibsatzradius = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Getriebe")(0).@treibradradius)
                ' Overwrites _Anz with the gear count of the first Getriebe, which sets how many
                ' Daten_Gang entries are added.
                _Anz = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Getriebe")(0).Elements("Gang").Count
                For g = 0 To _Anz - 1
                    Dim RM_GA As New Daten_Gang
                    RM_GA.uebersezung = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Zugmaschine")(0).Elements("Getriebe")(0).Elements("Gang")(g).@uebersetzung, ".", _I))
                    RM_G.gang.Add(RM_GA)
                Next g
                RM_ZM.Getriebe.Add(RM_G)
                RM_lok.Zugmaschine.Add(RM_ZM)

            Catch
            End Try

            ' Elements("Modell").Elements("Achse") collects the Achse children of every Modell
            ' element of this Rollmaterial into one list, in order.
            _Anz = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Modell").Elements("Achse").Count
            For i = 0 To _Anz - 1
                Dim RM_A As New Daten_Achse
                RM_A.Parameter = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Modell").Elements("Achse")(i).@Parameter, ".", _I))
                RM_A.Velocity = CSng(Replace(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("Modell").Elements("Achse")(i).@Velocity, ".", _I))
                RM_lok.Modell.Add(RM_A)
            Next i

            _AnzAp = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("AxisPreset").Count
            For i = 0 To _AnzAp - 1
                Dim RM_AP As New Daten_AxisPreset
                ' The number of preset values comes from the Count attribute of the first Table,
                ' not from counting its attributes.
                _AnzEp = CInt(_XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("AxisPreset")(i).Elements("Table").@Count)
                For ep = 0 To _AnzEp - 1
                    ' Values are stored as attributes e0, e1 and so on. A Count of 3 reads e0, e1
                    ' and e2 from the first Table, in that order.
                    Dim _Attribut As String = "e" & ep
                    Dim _XA As XAttribute = _XE.Elements("Fuhrpark").Elements("Zugverband")(_Index).Elements("Rollmaterial")(z).Elements("AxisPreset")(i).Elements("Table")(0).Attribute(_Attribut)
                    RM_AP.e.Add(CSng(Replace(_XA.Value.ToString, ".", _I)))
                Next ep
                RM_lok.AxisPreset.Add(RM_AP)
            Next i
            ' The finished piece is appended, so the order in Rollmaterial follows the document
            ' order.
            me_zv.Rollmaterial.Add(RM_lok)

        Next z
        ' Any exception during positioning is swallowed. The Daten_ZV is still returned, with
        ' whatever SX to SY2 values were set before the failure.
        Try

            ' Each track with a matching GleisID is processed in turn, so with duplicates the last
            ' match decides the stored points.
            For Each _GU As Daten_Gleis In (From _G As Daten_Gleis In _Gleise Where _G.GleisID = me_zv.GleisID Select _G)
                ' A curvature of 0 means a straight track: the point is PosX/PosY plus DirX/DirY
                ' times the distance.
                If _GU.Kruemmung = 0 Then 'Gerade
                    Dim _X, _Y As Single
                    _X = CSng(_GU.DirX * me_zv.parameter + _GU.PosX)
                    _Y = CSng(_GU.DirY * me_zv.parameter + _GU.PosY)

                    ' Track coordinates are divided by 100 and Y is negated for the screen. For
                    ' example, Pos (1000, 500), Dir (1, 0) and parameter 300 give X 1300, so SX is
                    ' 13 and SY is -5.
                    me_zv.SX = _X / 100
                    me_zv.SY = _Y / 100 * -1

                    Dim f As Single
                    ' Points 200 units behind and ahead are computed the same way. With the
                    ' numbers above, SX1 is 11 and SX2 is 15. Nothing clamps the distance, so a
                    ' parameter under 200 puts SX1/SY1 behind the track start.
                    f = me_zv.parameter - 200
                    _X = CSng(_GU.DirX * f + _GU.PosX)
                    _Y = CSng(_GU.DirY * f + _GU.PosY)

                    me_zv.SX1 = _X / 100
                    me_zv.SY1 = _Y / 100 * -1

                    f = me_zv.parameter + 200
                    _X = CSng(_GU.DirX * f + _GU.PosX)
                    _Y = CSng(_GU.DirY * f + _GU.PosY)

                    me_zv.SX2 = _X / 100
                    me_zv.SY2 = _Y / 100 * -1

                Else 'Bogen
                    ' On a curve each point lies on the circle through PosX/PosY, reached along
                    ' the chord.
                    Dim R, L, b_lok, x1, y1 As Single

                    L = CSng(_GU.Kruemmung * me_zv.parameter)
                    ' L is the angle turned, curvature times arc length, and R the radius
                    ' 1/Kruemmung. The chord 2R·sin(L/2) runs along the start direction
                    ' rotated by L/2. For example, Kruemmung 0.001 and parameter 500 give L = 0.5
                    ' rad, R = 1000 and a chord of about 494.8.
                    R = CSng(1 / _GU.Kruemmung)
                    b_lok = CSng(2 * R * Sin(L / 2))

                    ' The direction vector is rotated by L/2, scaled by the chord and added to the
                    ' start, then divided by 100. With Dir (1, 0), Pos (0, 0) and the example
                    ' above, x is about 479.4 / 100 and y is about 122.4 / 100. So SX is 4.794 and
                    ' SY is -1.224.
                    x1 = CSng((((_GU.DirX * Cos(L / 2) - _GU.DirY * Sin(L / 2)) * b_lok) + _GU.PosX) / 100.0)
                    y1 = CSng((((_GU.DirY * Cos(L / 2) + _GU.DirX * Sin(L / 2)) * b_lok) + _GU.PosY) / 100.0)

                    me_zv.SX = x1
                    me_zv.SY = y1 * -1


                    ' R is reused from the first point, and only the arc length changes. The chord
                    ' formula also holds for a negative L, giving a point on the same circle
                    ' extended back before the track start.
                    L = CSng(_GU.Kruemmung * (me_zv.parameter - 200))
                    b_lok = CSng(2 * R * Sin(L / 2))

                    x1 = CSng((((_GU.DirX * Cos(L / 2) - _GU.DirY * Sin(L / 2)) * b_lok) + _GU.PosX) / 100.0)
                    y1 = CSng((((_GU.DirY * Cos(L / 2) + _GU.DirX * Sin(L / 2)) * b_lok) + _GU.PosY) / 100.0)

                    me_zv.SX1 = x1
                    me_zv.SY1 = y1 * -1


                    ' The point 200 units ahead uses the same rotation and scaling as the main
                    ' point.
                    L = CSng(_GU.Kruemmung * (me_zv.parameter + 200))
                    b_lok = CSng(2 * R * Sin(L / 2))

                    x1 = CSng((((_GU.DirX * Cos(L / 2) - _GU.DirY * Sin(L / 2)) * b_lok) + _GU.PosX) / 100.0)
                    y1 = CSng((((_GU.DirY * Cos(L / 2) + _GU.DirX * Sin(L / 2)) * b_lok) + _GU.PosY) / 100.0)

                    me_zv.SX2 = x1
                    me_zv.SY2 = y1 * -1
                End If
            Next _GU
        Catch

        End Try

        ' The result always carries the Rollmaterial list in file order. The screen points stay
        ' unset when no track in _Gleise matches GleisID.
        Return me_zv
    End Function

End Class
