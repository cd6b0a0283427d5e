' Reads one track contact from a layout XML tree into a Daten_KP record and works out the points
' used to draw it. KP_Lesen finds the contact by three indexes (track system, track, contact) and
' copies its attributes. The track's Dreibein vectors (start position, running direction, Steg
' side vector) and its curvature decide where the marker points lie, either along a straight line
' or along a circular chord. Every computed coordinate is divided by 100 and has its Y sign
' flipped. Contacts of type &H600 also collect numbered train-depot entries. The code relies on
' Option Strict Off: attribute strings are converted to numbers implicitly, and the function
' returns Object.
Option Strict Off
Option Explicit On

Imports System.Xml.Linq

Partial Public Class Tracks

#Region "Laden KP"

    ''' <summary>
    ''' _GleisSystem, _Index_1 and _Z are zero-based positions in the Gleissystem, Gleis and Kontakt
    ''' element sequences. Colour, contact number and GleisID are stored as given. _GleisLaenge is
    ''' not read.
    ''' </summary>
    Public Function KP_Lesen(_XE As XElement, _GleisSystem As Integer, _Index_1 As Integer, _Z As Integer, _GleisID As Integer,
                             _GleisLaenge As Single, _Rot As Integer, _Gruen As Integer, _Blau As Integer, _KontaktNummer As Integer)


        ' This takes the current culture's decimal separator: the character at index 1 of "0.0" or
        ' "0,0". Every numeric attribute has "." replaced by it before the implicit
        ' string-to-Single conversion, so "12.5" becomes "12,5" under a comma culture.
        Dim uml As Char = String.Format("{0:0.0}", 0)(1)
        Dim Value As New Daten_KP

        ' Position is the distance along the track from the Dreibein origin, and all the geometry
        ' below measures from it.
        Value.Position = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Position, ".", uml)
        Value.GLIndex = _Index_1
        Value.KPIndex = _Z
        Value.BereitsGeloscht = False
        ' Vektor(0) is the origin. Vektor(1) (Rot) is the direction the track runs. Vektor(2)
        ' (Steg) is the sideways direction used only by &H800 contacts. Only the x and y
        ' components are read.
        Dim POsX As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(0).@x, ".", uml)
        Dim Posy As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(0).@y, ".", uml)
        Dim RotX As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(1).@x, ".", uml)
        Dim RotY As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(1).@y, ".", uml)
        Dim StegX As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(2).@x, ".", uml)
        Dim StegY As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Dreibein").Elements("Vektor")(2).@y, ".", uml)
        ' A curvature of 0 selects the straight-line formulas. Any other value is inverted into a
        ' radius (1 / Kruem), so the straight branches must stay guarded by the zero test.
        Dim Kruem As Single = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Charakteristik").@Kruemmung, ".", uml)

        Value.Rot = _Rot
        Value.Gruen = _Gruen
        Value.Blau = _Blau
        Value.Markiert = False
        Value.Anzeigen = True


        Value.KontaktNr = _KontaktNummer
        Value.Loeschen = False
        ' The record comes from the file, so it is flagged as already saved and not deleted.
        Value.BereitsGespeichert = True
        Value.GleisID = _GleisID
        ' The zero-based system index becomes a one-based ID.
        Value.GleisSystemID = _GleisSystem + 1

        ' These attributes are copied as read. A missing attribute gives Nothing, which the
        ' late-bound assignment turns into the field type's default.
        Value.ParaOderAnti = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@ParaOderAnti
        Value.fireOnPara = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@fireOnPara
        Value.fireOnAnti = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@fireOnAnti
        Value.Teiler = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Teiler
        Value.ActTeiler = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@ActTeiler
        Value.TrainSide = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TrainSide
        Value.Route = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Route
        Value.Route2 = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Route2
        Value.SetType = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@SetType
        Value.SetValue = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@SetValue
        Value.Delay = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Delay
        Value.ActDelay = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@ActDelay
        Value.TrainID = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TrainID
        Value.TrainID2 = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TrainID2
        Value.Light = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Light
        Value.LastTrainID = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@LastTrainID
        Value.LastOfs = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@LastOfs
        Value.ConnectF = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@ConnectF
        Value.ConnectR = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@ConnectR
        Value.VolDist = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@VolDist
        Value.zuStellung = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@zuStellung
        Value.Wartender = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Wartender
        Value.AxisPos = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@AxisPos
        ' The XML names AxisFilter and NameFilter land in the fields AxisFiler and NameFiler, so a
        ' search for one spelling will not find the other.
        Value.AxisFiler = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@AxisFilter
        Value.NameFiler = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@NameFilter
        Value.TrainNewName = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TrainNewName
        Value.KontaktDist = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@KontaktDist
        Value.TrainDist = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TrainDist
        Value.LuaFn = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@LuaFn
        Value.Group = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Group
        Value.SignalData = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@SignalData
        Value.KontaktZiel = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@KontaktZiel
        Value.Wechseln = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@Wechseln
        Value.clsid = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@clsid
        Value.TipTxt = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TipTxt
        Value.TipBGCR = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TipBGCR, ".", uml)
        ' A stored 0 in any tooltip colour channel, or in TipShow, is replaced by 1.
        If Value.TipBGCR = 0 Then Value.TipBGCR = 1
        Value.TipBGCG = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TipBGCG, ".", uml)
        If Value.TipBGCG = 0 Then Value.TipBGCG = 1
        Value.TipBGCB = Replace(_XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TipBGCB, ".", uml)
        If Value.TipBGCB = 0 Then Value.TipBGCB = 1
        Value.TipShow = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).@TipShow
        If Value.TipShow = 0 Then Value.TipShow = 1

        ' Comparison binds tighter than Not, so this reads (SetType <> &H8000) And (Group > 0).
        ' Grouped contacts start hidden unless they are &H8000.
        If Not Value.SetType = &H8000 And Value.Group > 0 Then Value.Anzeigen = False

        ' &H8000 contacts get two points offset 200 units to either side along the Steg vector; on
        ' curved track their radius is 200 shorter on the Steg side and 200 longer on the other.
        If Value.SetType = &H8000 Then
            Dim posw1X As Double = POsX + (200 * StegX)
            Dim posw1Y As Double = Posy + (200 * StegY)
            Dim posW2X As Double = POsX + (-200 * StegX)
            Dim posW2Y As Double = Posy + (-200 * StegY)
            Dim Distanz As Single = Value.Position
            If Kruem = 0 Then
                ' Example: origin (0,0), Rot (1,0), Steg (0,1) and Position 1000 give SX1 = 10,
                ' SY1 = -2, SX2 = 10 and SY2 = 2.
                Value.SX1 = (RotX * Distanz + posw1X) / 100
                Value.SY1 = (RotY * Distanz + posw1Y) / 100 * -1
                Value.SX2 = (RotX * Distanz + posW2X) / 100
                Value.SY2 = (RotY * Distanz + posW2Y) / 100 * -1
            Else
                Dim Winkel, Rad, Bogen, Hx As Single
                Winkel = Kruem * Distanz
                Bogen = 1 / Kruem - 200
                Hx = 2 * Bogen * System.Math.Sin(Winkel / 2)
                Value.SX1 = ((RotX * System.Math.Cos(Winkel / 2) - RotY * System.Math.Sin(Winkel / 2)) * Hx + posw1X) / 100
                Value.SY1 = ((RotY * System.Math.Cos(Winkel / 2) + RotX * System.Math.Sin(Winkel / 2)) * Hx + posw1Y) / 100 * -1
                Winkel = Kruem * Distanz
                Rad = 1 / Kruem + 200
                Hx = 2 * Rad * System.Math.Sin(Winkel / 2)
                Value.SX2 = ((RotX * System.Math.Cos(Winkel / 2) - RotY * System.Math.Sin(Winkel / 2)) * Hx + posW2X) / 100
                Value.SY2 = ((RotY * System.Math.Cos(Winkel / 2) + RotX * System.Math.Sin(Winkel / 2)) * Hx + posW2Y) / 100 * -1
            End If
        End If

        ' On straight track these types get four points along the running direction: the contact
        ' itself, 110 ahead, 100 behind and 15 ahead. SX/SY are set again identically by the
        ' general block below.
        If Value.SetType = &H600 Or Value.SetType = &H500 Then
            If Kruem = 0 Then
                Dim Xs As Single = RotX * Value.Position + POsX
                Dim XY As Single = RotY * Value.Position + Posy
                Value.SX = Xs / 100
                Value.SY = XY / 100 * -1
                Dim PunktPosition As Single = Value.Position + 110
                Xs = RotX * PunktPosition + POsX
                XY = RotY * PunktPosition + Posy
                Value.SX1 = Xs / 100
                Value.SY1 = XY / 100 * -1
                PunktPosition = Value.Position - 100
                Xs = RotX * PunktPosition + POsX
                XY = RotY * PunktPosition + Posy
                Value.SX2 = Xs / 100
                Value.SY2 = XY / 100 * -1
                PunktPosition = Value.Position + 15
                Xs = RotX * PunktPosition + POsX
                XY = RotY * PunktPosition + Posy
                Value.SX3 = Xs / 100
                Value.SY3 = XY / 100 * -1
            Else
            End If

        End If

        ' Every contact type gets its main point SX/SY here. Example: origin (500,200), Rot (1,0)
        ' and Position 1000 give SX = 15 and SY = -2.
        If Kruem = 0 Then
            Dim xs As Single = RotX * Value.Position + POsX
            Dim Ys As Single = RotY * Value.Position + Posy
            Value.SX = xs / 100
            Value.SY = Ys / 100 * -1
            ' Types other than &H8000, &H600 and &H500 get end points 200 behind and 200 ahead.
            ' Continuing the example, SX1 = 13 and SX2 = 17. The excluded types keep the SX1/SX2
            ' values set above.
            If Not Value.SetType = &H8000 And Not Value.SetType = &H600 And Not Value.SetType = &H500 Then
                Dim PunktPosition As Single = Value.Position - 200
                xs = RotX * PunktPosition + POsX
                Ys = RotY * PunktPosition + Posy
                Value.SX1 = xs / 100
                Value.SY1 = Ys / 100 * -1
                PunktPosition = Value.Position + 200
                xs = RotX * PunktPosition + POsX
                Ys = RotY * PunktPosition + Posy
                Value.SX2 = xs / 100
                Value.SY2 = Ys / 100 * -1
            End If
        Else
            ' On curved track the angle is curvature times distance, the radius is 1 / curvature,
            ' and the chord is Hx = 2 · radius · sin(angle/2). The chord is laid along the
            ' start direction rotated by half the angle. For example, Kruem = 0.001 and Position =
            ' 1000 give an angle of 1 rad, a radius of 1000 and Hx ≈ 958.9.
            Dim Bogenmass As Single
            Dim Hx, Bogen As Single
            Bogenmass = Kruem * Value.Position
            Bogen = 1 / Kruem
            Hx = 2 * Bogen * System.Math.Sin(Bogenmass / 2)
            ' Rotating Rot by half the angle gives the chord direction. Adding the chord to the
            ' origin gives the point on the arc.
            Dim SxP As Single = ((RotX * System.Math.Cos(Bogenmass / 2) - RotY * System.Math.Sin(Bogenmass / 2)) * Hx + POsX) / 100
            Dim SyP As Single = ((RotY * System.Math.Cos(Bogenmass / 2) + RotX * System.Math.Sin(Bogenmass / 2)) * Hx + Posy) / 100
            Value.SX = SxP
            Value.SY = SyP * -1
            If Not Value.SetType = &H8000 And Not Value.SetType = &H600 And Not Value.SetType = &H500 Then
                ' The radius Bogen stays 1 / Kruem. Only the angle changes, so the points 200
                ' behind and 200 ahead lie on the same circle as the contact.
                Bogenmass = Kruem * (Value.Position - 200)
                Hx = 2 * Bogen * System.Math.Sin(Bogenmass / 2)
                SxP = ((RotX * System.Math.Cos(Bogenmass / 2) - RotY * System.Math.Sin(Bogenmass / 2)) * Hx + POsX) / 100
                SyP = ((RotY * System.Math.Cos(Bogenmass / 2) + RotX * System.Math.Sin(Bogenmass / 2)) * Hx + Posy) / 100
                Value.SX1 = SxP
                Value.SY1 = SyP * -1
                Bogenmass = Kruem * (Value.Position + 200)
                Hx = 2 * Bogen * System.Math.Sin(Bogenmass / 2)
                SxP = ((RotX * System.Math.Cos(Bogenmass / 2) - RotY * System.Math.Sin(Bogenmass / 2)) * Hx + POsX) / 100
                SyP = ((RotY * System.Math.Cos(Bogenmass / 2) + RotX * System.Math.Sin(Bogenmass / 2)) * Hx + Posy) / 100
                Value.SX2 = SxP
                Value.SY2 = SyP * -1
            End If
        End If

        ' Depot entries are stored as attribute groups suffixed _0, _1, and so on. At most 201
        ' groups (0 to 200) are read.
        If Value.SetType = &H600 Then
            Try
                For i As Integer = 0 To 200
                    Dim TrainDepot As New Daten_Zugdepot
                    Dim VariabelenName As String = "TTrainId_" & i
                    Dim myAttribut As XAttribute = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).Attribute(VariabelenName)
                    ' When an attribute for index i is missing, Attribute returns Nothing and
                    ' reading .Value throws. The empty Catch then ends the loop. If groups 0 to 2
                    ' exist, i = 3 throws and three entries remain.
                    TrainDepot.TrainID = myAttribut.Value.ToString

                    VariabelenName = "TRouteId_" & i
                    myAttribut = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).Attribute(VariabelenName)
                    TrainDepot.RouteID = myAttribut.Value.ToString

                    VariabelenName = "TSpeed_" & i
                    myAttribut = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).Attribute(VariabelenName)
                    TrainDepot.Speed = myAttribut.Value.ToString

                    VariabelenName = "TTime_" & i
                    myAttribut = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).Attribute(VariabelenName)
                    TrainDepot.Time = myAttribut.Value.ToString

                    VariabelenName = "TDir_" & i
                    myAttribut = _XE.Elements("Gleissystem")(_GleisSystem).Elements("Gleis")(_Index_1).Elements("Kontakt")(_Z).Attribute(VariabelenName)
                    TrainDepot.Dir = myAttribut.Value.ToString

                    ' The entry is added only after all five attributes were read, so a group with
                    ' any attribute missing is dropped, and so are all later groups.
                    Value.Depot.Add(TrainDepot)
                Next
            Catch ex As Exception

            End Try

        End If

        ' The Daten_KP is returned as Object because the function declares no return type.
        Return Value
    End Function


#End Region

End Class
