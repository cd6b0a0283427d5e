' Builds one 3D camera record from the camera element at a given index under Kamera3D, copying its
' attributes and its Gleisort, Gleisort2, Look1 and Dir children into a Daten_3DKamera, with '.'
' in numeric values swapped for the current culture's decimal separator. It then searches the
' caller's track elements for the track named in Gleisort and derives the camera's plan position
' SX/SY from that track's start point, direction and curvature. The colour comes from the caller,
' and the display and deletion flags get fixed values before the record is returned.
Partial Public Class Tracks
    Function _3D_Kamera_Lesen(ByVal _XE As XElement, _Index_1 As Integer, _Rot As Integer, _Gruen As Integer, _Blau As Integer, ByVal _GleisElemente As List(Of Daten_Gleis))
        ' Formats zero as "0.0" in the current culture and takes the character at index 1, giving
        ' ',' under a German culture ("0,0") or '.' under an invariant one. The XML always stores
        ' '.', so "12.5" becomes "12,5" and later converts correctly when assigned to
        ' culture-dependent numeric fields.
        Dim dezimaltrennzeichen As Char = String.Format("{0:0.0}", 0)(1)
        Dim Eintrag As New Daten_3DKamera
        Eintrag.Status = 0
        Eintrag.Loeschen = False

        Eintrag.Art = 2

        '<Kamera3D>
        '<Kammera id = "0" name="Kamera 1" DOF="." Dynamic="." FocalIdx="." FStopIdx="." TakeSwitch="." SubDist=".." DOFSubDist=".." DOFShiftNear=".." DOFShiftFar=".." MarkedZOfs="." Gyroscope=".." Select=".." Interpolate=".." FOV=".." SleepB=".." SleepE=".." ITScale=".." ITSpeed=".." ITMode=".." ITTime=".." ITRepeat=".." ITColor="." Beschreibung=".">

        Eintrag.Geschwindigkeit = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Geschwindigkeit").Value, ".", dezimaltrennzeichen)
        Eintrag.Duration = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Duration").Value, ".", dezimaltrennzeichen)
        Eintrag.NextID = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("NextID").Value, ".", dezimaltrennzeichen)
        Eintrag.id = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("id").Value, ".", dezimaltrennzeichen)
        ' The name and Beschreibung are taken verbatim, so dots in free text are not turned into
        ' the decimal separator.
        Eintrag.name = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("name").Value
        Eintrag.DOF = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("DOF").Value, ".", dezimaltrennzeichen)
        Eintrag.Dynamic = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Dynamic").Value, ".", dezimaltrennzeichen)
        Eintrag.FocalIdx = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("FocalIdx").Value, ".", dezimaltrennzeichen)
        Eintrag.FStopIdx = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("FStopIdx").Value, ".", dezimaltrennzeichen)
        Eintrag.TakeSwitch = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("TakeSwitch").Value, ".", dezimaltrennzeichen)
        Eintrag.SubDist = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("SubDist").Value, ".", dezimaltrennzeichen)
        Eintrag.DOFSubDist = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("DOFSubDist").Value, ".", dezimaltrennzeichen)
        Eintrag.DOFShiftNear = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("DOFShiftNear").Value, ".", dezimaltrennzeichen)
        Eintrag.DOFShiftFar = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("DOFShiftFar").Value, ".", dezimaltrennzeichen)
        Eintrag.MarkedZOfs = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("MarkedZOfs").Value, ".", dezimaltrennzeichen)
        Eintrag.Gyroscope = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Gyroscope").Value, ".", dezimaltrennzeichen)
        Eintrag.Select_ = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Select").Value, ".", dezimaltrennzeichen)
        Eintrag.Interpolate = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Interpolate").Value, ".", dezimaltrennzeichen)
        Eintrag.FOV = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("FOV").Value, ".", dezimaltrennzeichen)
        Eintrag.SleepB = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("SleepB").Value, ".", dezimaltrennzeichen)
        Eintrag.SleepE = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("SleepE").Value, ".", dezimaltrennzeichen)
        Eintrag.ITScale = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITScale").Value, ".", dezimaltrennzeichen)
        Eintrag.ITSpeed = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITSpeed").Value, ".", dezimaltrennzeichen)
        Eintrag.ITMode = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITMode").Value, ".", dezimaltrennzeichen)
        Eintrag.ITTime = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITTime").Value, ".", dezimaltrennzeichen)
        Eintrag.ITRepeat = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITRepeat").Value, ".", dezimaltrennzeichen)
        Eintrag.ITColor = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("ITColor").Value, ".", dezimaltrennzeichen)
        Eintrag.Beschreibung = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Attribute("Beschreibung").Value

        ' Only the first Gleisort child is read. The system and track IDs are left unconverted
        ' because they are matched against the track list below.
        Eintrag.Gleisort_GleissystemID = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort")(0).Attribute("gleissystemID").Value
        Eintrag.Gleisort_gleisID = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort")(0).Attribute("gleisID").Value
        Eintrag.Gleisort_parameter = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort")(0).Attribute("parameter").Value, ".", dezimaltrennzeichen)
        Eintrag.Gleisort_ausrichtung = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort")(0).Attribute("ausrichtung").Value

        Eintrag.Gleisort2_GleissystemID = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort2")(0).Attribute("gleissystemID").Value
        Eintrag.Gleisort2_gleisID = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort2")(0).Attribute("gleisID").Value
        Eintrag.Gleisort2_parameter = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort2")(0).Attribute("parameter").Value, ".", dezimaltrennzeichen)
        Eintrag.Gleisort2_ausrichtung = _XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Gleisort2")(0).Attribute("ausrichtung").Value

        Eintrag.Look1_x = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Look1")(0).Attribute("x").Value, ".", dezimaltrennzeichen)
        Eintrag.Look1_y = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Look1")(0).Attribute("y").Value, ".", dezimaltrennzeichen)
        Eintrag.Look1_z = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Look1")(0).Attribute("z").Value, ".", dezimaltrennzeichen)

        Eintrag.Dir_x = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Dir")(0).Attribute("x").Value, ".", dezimaltrennzeichen)
        Eintrag.Dir_y = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Dir")(0).Attribute("y").Value, ".", dezimaltrennzeichen)
        Eintrag.Dir_z = Replace(_XE.Elements("Kamera3D").Elements("Kammera")(_Index_1).Elements("Dir")(0).Attribute("z").Value, ".", dezimaltrennzeichen)

        ' The colour is not read from the XML; it comes from the caller's arguments.
        Eintrag.Rot = _Rot
        Eintrag.Gruen = _Gruen
        Eintrag.Blau = _Blau
        Eintrag.Anzeigen = True

        Dim GleisElement As Daten_Gleis
        Dim Trigger As String

        Dim _PosX As Single
        Dim _PosY As Single
        Dim _Sehne As Single
        Dim _alpha As Single
        Dim _R As Single


        ' Any exception in the position calculation is caught and ignored, leaving SX and SY with
        ' whatever values they had before.
        Try
            For Each GleisElement In _GleisElemente
                ' Every matching element recomputes SX and SY, so if several elements share the
                ' same system and track ID, the last one in the list wins. A match whose Laenge is
                ' 0 enters neither branch and leaves the position unchanged.
                If GleisElement.TrackSystemNumber = Eintrag.Gleisort_GleissystemID And
                    GleisElement.GleisID = Eintrag.Gleisort_gleisID Then
                    Trigger = ""

                    ' Straight track: the point lies at the start plus the direction scaled by the
                    ' parameter. For example, PosX 200, DirX 1 and parameter 50 give 250, so SX is
                    ' 2.5.
                    If GleisElement.Kruemmung = 0 And GleisElement.Laenge <> 0 Then

                        ' A parameter of 0 is replaced by 1 and written back into the entry, so
                        ' the returned record carries 1 rather than 0.
                        If Eintrag.Gleisort_parameter = 0 Then Eintrag.Gleisort_parameter = 1

                        _PosX = GleisElement.DirX * CSng(Eintrag.Gleisort_parameter) + GleisElement.PosX
                        _PosY = GleisElement.DirY * CSng(Eintrag.Gleisort_parameter) + GleisElement.PosY

                        ' Track coordinates are divided by 100, and Y is negated for the camera's
                        ' plan position.
                        Eintrag.SX = _PosX / 100
                        Eintrag.SY = _PosY / 100 * -1

                    End If


                    ' Arcuszweig
                    If GleisElement.Kruemmung <> 0 And GleisElement.Laenge <> 0 Then

                        ' As in the straight branch, a zero parameter becomes 1 and is stored.
                        ' Here this also avoids a zero angle, which would make the radius a
                        ' division by zero.
                        If Eintrag.Gleisort_parameter = 0 Then Eintrag.Gleisort_parameter = 1

                        ' The parameter is the arc length, so alpha is the turned angle and R =
                        ' parameter/alpha = 1/Kruemmung. A negative curvature gives a negative
                        ' alpha and mirrors the turn.
                        _alpha = GleisElement.Kruemmung * CSng(Eintrag.Gleisort_parameter)
                        _R = CSng(Eintrag.Gleisort_parameter) / _alpha

                        ' The straight-line distance from the track start to the point on the arc
                        ' is the chord, 2R·sin(alpha/2).
                        _Sehne = 2 * _R * Math.Sin(_alpha / 2)

                        ' The chord runs along the start direction rotated by alpha/2. For
                        ' example, Kruemmung 0.01, parameter 100, Dir (1,0) and start (0,0) give
                        ' alpha 1, R 100 and a chord of about 95.89, so the point is (84.15,
                        ' 45.97). That yields SX 0.8415 and SY -0.4597.
                        _PosX = (GleisElement.DirX * Math.Cos(_alpha / 2) - GleisElement.DirY * Math.Sin(_alpha / 2)) * _Sehne + GleisElement.PosX
                        _PosY = (GleisElement.DirY * Math.Cos(_alpha / 2) + GleisElement.DirX * Math.Sin(_alpha / 2)) * _Sehne + GleisElement.PosY


                        Eintrag.SX = _PosX / 100
                        Eintrag.SY = _PosY / 100 * -1

                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Eintrag.Anzeigen = True

        ' Marking, deletion and selection flags are reset here regardless of the XML, so a freshly
        ' read camera starts unmarked and without a remark.
        Eintrag.Markiert = False
        Eintrag.Loesch_Markierung = False
        Eintrag.Loeschen = False
        Eintrag.Bemerkung = ""
        Eintrag.TELLAVELGewaehlt = False

        ' The record is returned even when no track matched, in which case SX and SY were never
        ' set by this function.
        Return Eintrag
    End Function


End Class
