' Builds one Daten_Kollektor from the Index_1-th "Kollektor" child of XE: its id, four coordinate
' vectors under "Dreibein", and one Kol per "Gleis" child. A second function counts the "Kammera"
' elements under "Kammerasammlung". Before assignment, a dot in coordinate text is replaced with
' the current culture's decimal separator.
Imports System.Xml.Linq

Partial Public Class Tracks

    Public Function Kollektor_Lesen(XE As XElement, Index_1 As Integer)

        Dim DK As New Daten_Kollektor

        ' A record read from the file counts as already stored and not marked for deletion.
        DK.BereitsGespeichert = True
        DK.Loeschen = False
        DK.BereitsGeloscht = False

        DK.KLIndex = Index_1
        Dim Dezimalzeichen As Char
        ' Formatting 0 with "0.0" gives "0.0" or "0,0", so character 1 is the culture's separator;
        ' under a comma culture "1.5" becomes "1,5".
        Dezimalzeichen = String.Format("{0:0.0}", 0)(1)

        DK.ID = XE.Elements("Kollektor")(Index_1).@id

        ' Vektor position 0 fills Pos, and positions 1, 2 and 3 fill Dir, Nor and Bin in that
        ' order.
        DK.PosX = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@x, ".", Dezimalzeichen)
        DK.PosY = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@y, ".", Dezimalzeichen)
        DK.PosZ = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(0).@z, ".", Dezimalzeichen)

        DK.DirX = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@x, ".", Dezimalzeichen)
        DK.DirY = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@y, ".", Dezimalzeichen)
        DK.DirZ = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(1).@z, ".", Dezimalzeichen)

        DK.NorX = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@x, ".", Dezimalzeichen)
        DK.NorY = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@y, ".", Dezimalzeichen)
        DK.NorZ = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(2).@z, ".", Dezimalzeichen)

        DK.BinX = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@x, ".", Dezimalzeichen)
        DK.BinY = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@y, ".", Dezimalzeichen)
        DK.BinZ = Replace(XE.Elements("Kollektor")(Index_1).Elements("Dreibein").Elements("Vektor")(3).@z, ".", Dezimalzeichen)

        Dim Temp_Anzahl = XE.Elements("Kollektor")(Index_1).Elements("Gleis").Count
        ' Each Gleis child adds one Kol in document order; with no Gleis children DK.Gleis gets
        ' nothing added.
        For a = 0 To Temp_Anzahl - 1
            Dim Temp_Gleis As New Kol
            Temp_Gleis.gleisID = XE.Elements("Kollektor")(Index_1).Elements("Gleis")(a).@gleisID
            Temp_Gleis.gleissystemID = XE.Elements("Kollektor")(Index_1).Elements("Gleis")(a).@gleissystemID
            DK.Gleis.Add(Temp_Gleis)
        Next

        Return DK

    End Function

    Public Function _Kamera_Zaehlen(XE As XElement)
        Dim Temp_Kammera As Integer
        ' Gives 0 when there is no Kammerasammlung or no Kammera element.
        Temp_Kammera = Aggregate c In XE.Elements("Kammerasammlung").Elements("Kammera") Into Count()
        Return Temp_Kammera
    End Function

End Class
