' Turns parts of a track XML document into data objects. _Kamera_Lesen builds one camera record
' from the Kammera element at position Index_1 under Kammerasammlung. Options_Lesen collects the
' route and sound lists from the first Options element. The camera reader copies the caller's
' colour values into the record and clears its marking and delete flags. Neither method keeps
' state between calls, so they can be called in any order.
Partial Public Class Tracks

    '--- Kameradaten aus XMLDatei lesen
    Function _Kamera_Lesen(ByVal XE As XElement, ByVal Index_1 As Integer, ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer)
        ' Kamera Objekt erzeugen
        Dim Komma As Char = String.Format("{0:0.0}", 0).Chars(1)
        Dim Daten_Kamera As Daten_Kamera = New Daten_Kamera
        ' Index_1 picks the Kammera element by position, and every field below is read from that
        ' same element.
        Daten_Kamera.name = XE.<Kammerasammlung>.<Kammera>(Index_1).@name
        Daten_Kamera.DOF = XE.<Kammerasammlung>.<Kammera>(Index_1).@DOF
        Daten_Kamera.Dynamic = XE.<Kammerasammlung>.<Kammera>(Index_1).@Dynamic
        Daten_Kamera.FocalIdx = XE.<Kammerasammlung>.<Kammera>(Index_1).@FocalIdx
        Daten_Kamera.FStopIdx = XE.<Kammerasammlung>.<Kammera>(Index_1).@FStopIdx
        Daten_Kamera.SubDist = XE.<Kammerasammlung>.<Kammera>(Index_1).@SubDist
        Daten_Kamera.DOFSubDist = XE.<Kammerasammlung>.<Kammera>(Index_1).@DOFSubDist
        Daten_Kamera.DOFShiftNear = XE.<Kammerasammlung>.<Kammera>(Index_1).@DOFShiftNear
        Daten_Kamera.DOFShiftFar = XE.<Kammerasammlung>.<Kammera>(Index_1).@DOFShiftFar
        Daten_Kamera.FOV = XE.<Kammerasammlung>.<Kammera>(Index_1).@FOV
        Daten_Kamera.TakeSwitch = XE.<Kammerasammlung>.<Kammera>(Index_1).@TakeSwitch
        ' Komma holds the current culture's decimal separator, taken as the second character of 0
        ' formatted as "0.0". The XML writes a dot, so "123.5" becomes "123,5" under a German
        ' culture and later numeric conversion reads it correctly. Vektor entries 0 to 3 fill Pos,
        ' Dir, Nor and Bin in that order.
        Daten_Kamera.PosX = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(0).@x, ".", Komma)
        Daten_Kamera.PosY = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(0).@y, ".", Komma)
        Daten_Kamera.PosZ = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(0).@z, ".", Komma)

        Daten_Kamera.DirX = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(1).@x, ".", Komma)
        Daten_Kamera.DirY = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(1).@y, ".", Komma)
        Daten_Kamera.DirZ = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(1).@z, ".", Komma)

        Daten_Kamera.NorX = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(2).@x, ".", Komma)
        Daten_Kamera.NorY = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(2).@y, ".", Komma)
        Daten_Kamera.NorZ = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(2).@z, ".", Komma)

        Daten_Kamera.BinX = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(3).@x, ".", Komma)
        Daten_Kamera.BinY = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(3).@y, ".", Komma)
        Daten_Kamera.BinZ = Replace(XE.<Kammerasammlung>.<Kammera>(Index_1).<Dreibein>.<Vektor>(3).@z, ".", Komma)

        Daten_Kamera.Status = "OK"
        ' SX and SY scale the position down by 100 and flip the sign of Y: PosX 250 gives SX 2.5,
        ' and PosY 300 gives SY -3.
        Daten_Kamera.SX = Daten_Kamera.PosX / 100
        Daten_Kamera.SY = Daten_Kamera.PosY / 100 * (-1)
        Daten_Kamera.Rot = _Rot
        Daten_Kamera.Gruen = _Gruen
        Daten_Kamera.Blau = _Blau

        ' An entry named "Leer" is still returned, but with Anzeigen set to False.
        If Daten_Kamera.name = "Leer" Then
            Daten_Kamera.Anzeigen = False
        Else
            Daten_Kamera.Anzeigen = True
        End If

        Daten_Kamera.Markiert = False
        Daten_Kamera.Loesch_Markierung = False
        Daten_Kamera.Loeschen = False
        Daten_Kamera.Bemerkung = ""
        Daten_Kamera.TELLAVELGewaehlt = False
        Return Daten_Kamera
    End Function


    Function Options_Lesen(ByVal XE As XElement, ByVal Index_1 As Integer)
        Dim Daten_Options As Daten_Options = New Daten_Options
        ' Both counts come from the first Options element and bound the loops below, and a count
        ' of 0 skips its loop.
        Daten_Options.RouteItems = XE.<Options>(0).@RouteItems
        Daten_Options.SoundItems = XE.<Options>(0).@SoundItems
        Dim N_ As String
        Dim B_ As String
        Dim Z_ As Double
        Dim Routedata As RT_Details
        Dim X_ As Double
        ' Attribute names are built from the counter, for example RouteId_0 and RouteName_0 for
        ' the first route. Because Z_ holds whole values, concatenation gives "0", not "0.0".
        ' Every index below the count needs both attributes, since .Value on a missing attribute
        ' throws.
        For Z_ = 0 To Daten_Options.RouteItems - 1
            Routedata = New RT_Details
            N_ = "RouteId_" & Z_
            Dim _ID As XAttribute = XE.<Options>(0).Attribute(XName.Get(N_))
            Routedata.ID = _ID.Value
            B_ = "RouteName_" & Z_
            Dim _Na As XAttribute = XE.<Options>(0).Attribute(XName.Get(B_))
            Routedata.Name = _Na.Value
            Daten_Options.Routes.Add(Routedata)
        Next
        ' Sounds are read the same way from the SndId_ and SndName_ attributes into RT_Details
        ' objects, so routes and sounds share one record type.
        For X_ = 0 To Daten_Options.SoundItems - 1
            Routedata = New RT_Details
            N_ = "SndId_" & X_
            Dim _ID As XAttribute = XE.<Options>(0).Attribute(XName.Get(N_))
            Routedata.ID = _ID.Value
            B_ = "SndName_" & X_
            Dim _Na As XAttribute = XE.<Options>(0).Attribute(XName.Get(B_))
            Routedata.Name = _Na.Value
            Daten_Options.Sounds.Add(Routedata)
        Next
        Return Daten_Options
    End Function

End Class
