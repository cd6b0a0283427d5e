' Builds one signal record (Daten_Signal) from a loaded track-layout XML tree. The record is
' addressed by three zero-based positions: the Gleissystem element, the Gleis inside it, and the
' Meldung inside that Gleis. The function walks that same path for every value it reads, copying
' attributes of the Meldung, its Signal child and each of its Route children into the record and
' its route list. Text holding decimals is first rewritten to the current culture's decimal
' separator, so the implicit conversions to numbers parse it correctly. Colour fields come from
' the caller's arguments, and the display and state flags are set to fixed values rather than read
' from the XML.
Partial Public Class Tracks

    ''' <summary>
    ''' Returns the filled Daten_Signal. With no As clause, the declared result type is Object.
    ''' _GleisSystem, _Index and _SG_Index are zero-based element positions; an index past the end
    ''' makes ElementAtOrDefault yield Nothing for that level.
    ''' </summary>
    Function SG_Lesen(ByVal _XE As XElement, ByVal _GleisSystem As Integer, ByVal _Index As Integer, ByVal _SG_Index As Integer, ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer)
        ' Formatting 0 with "0.0" under the current culture gives "0", the decimal separator, then
        ' "0", so character 1 is that separator. Under a comma culture this is ",", and a later
        ' Replace turns "1.5" into "1,5", which the implicit conversion then reads as 1.5.
        Dim Log_Aktion As String = String.Format("{0:0.0}", 0)(1)

        Dim Daten_SG As New Daten_Signal
        Dim X, Y, A, B, R_V, IK, Z_i As Single
        Dim GL_ID, c, i As Integer

        ' The display and state flags are fixed for every record read here. They are not taken
        ' from the XML.
        Daten_SG.AnzeigeFilter = True
        Daten_SG.Markiert_KP = False
        Daten_SG.BereitsGeloscht = False

        ' The first three Vektor children of the Gleis's Dreibein element supply x/y pairs. Each
        ' attribute text gets the separator replacement before its implicit conversion to Single.
        B = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(0).@x, ".", Log_Aktion)
        Z_i = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(0).@y, ".", Log_Aktion)
        X = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(1).@x, ".", Log_Aktion)
        Y = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(1).@y, ".", Log_Aktion)
        A = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(2).@x, ".", Log_Aktion)
        R_V = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Dreibein").Elements("Vektor")(2).@y, ".", Log_Aktion)

        ' Curvature comes from the Gleis's Charakteristik element. The GleisID attribute on the
        ' Gleis itself is copied into the record's GleisID further down.
        IK = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Charakteristik").@Kruemmung, ".", Log_Aktion)
        GL_ID = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).@GleisID

        ' The colour components are taken as passed in by the caller. They are not read from the
        ' XML.
        Daten_SG.Rot = _Rot
        Daten_SG.Gruen = _Gruen
        Daten_SG.Blau = _Blau

        Daten_SG.Anzeigen = True
        Daten_SG.Markiert = False
        Daten_SG.GleisID = GL_ID
        ' Adding 1 turns the zero-based position into a one-based number, so a _GleisSystem of 0
        ' is stored as 1. GLIndex and SGIndex keep the zero-based values they were given.
        Daten_SG.GleisSystem = _GleisSystem + 1
        Daten_SG.SGIndex = _SG_Index
        Daten_SG.TextAnzeigen = True
        Daten_SG.GLIndex = _Index
        Daten_SG.BereitsGespeichert = True
        Daten_SG.Loeschen = False

        ' Every Meldung field below reads from the same element: the _SG_Index-th Meldung of the
        ' chosen Gleis. Position gets the separator replacement because it holds decimal text,
        ' while the following attributes are assigned as read.
        Daten_SG.Position = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@Position, ".", Log_Aktion)
        Daten_SG.ParaOderAnti = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@ParaOderAnti
        Daten_SG.fireOnPara = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@fireOnPara
        Daten_SG.fireOnAnti = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@fireOnAnti
        Daten_SG.clsid = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@clsid
        Daten_SG.name = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@name

        ' The name is upper-cased, so the match ignores case: "system\route_signals.3ds" anywhere
        ' in the name gives "FS_S". The S path is tested before the Z path, and any other name,
        ' including one matching neither, falls through to "SG".
        If (UCase(Daten_SG.name).Contains("SYSTEM\ROUTE_SIGNALS.3DS") = True) Then
            Daten_SG.SG_Typ = "FS_S"
        ElseIf (UCase(Daten_SG.name).Contains("SYSTEM\ROUTE_SIGNALZ.3DS") = True) Then
            Daten_SG.SG_Typ = "FS_Z"
        Else
            Daten_SG.SG_Typ = "SG"
        End If

        Daten_SG.Key_ID = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@Key_Id
        Daten_SG.Hofs = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@Hofs
        Daten_SG.Vofs = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@Vofs

        Daten_SG.TipTxt = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@TipTxt
        Daten_SG.TipBGCR = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@TipBGCR
        Daten_SG.TipBGCG = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@TipBGCG
        Daten_SG.TipBGCB = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@TipBGCB
        Daten_SG.Routes = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).@Routes

        ' KontaktZiel is the text of the first KontaktZiel child. The stellung attribute and the
        ' Signal attributes after it come from the first Signal child, because VB's Value and
        ' attribute axis on a collection read its first element.
        Daten_SG.KontaktZiel = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("KontaktZiel").Value
        Daten_SG.stellung = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@stellung

        ' wirkungsdistanz holds decimal text, so it gets the same separator replacement as
        ' Position.
        Daten_SG.wirkungsdistanz = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@wirkungsdistanz, ".", Log_Aktion)
        Daten_SG.StopAt = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@StopAt
        Daten_SG.Delay = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@Delay
        Daten_SG.ActDelay = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@ActDelay

        Daten_SG.SignalData = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@SignalData
        ' Count decides how many numbered Fn attributes are read from the first Signal element. A
        ' Count of 0 or less skips the loop.
        Daten_SG.Count = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").@Count
        ' Format pads the counter to two digits, so with Count 3 the attributes Fn01, Fn02 and
        ' Fn03 are read. Attribute returns Nothing for a missing name, so each numbered attribute
        ' up to Count must exist for .Value to succeed.
        For cnt = 1 To Daten_SG.Count
            Daten_SG.Fn.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Signal").ElementAtOrDefault(0).Attribute("Fn" & Format(cnt, "00")).Value)
        Next

        ' c is the last valid Route index, so a Meldung with no Route children gives c = -1 and
        ' the loop adds no routes.
        c = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").Count - 1
        For j = 0 To c
            ' A new Daten_SG_Routen is created on each pass, so every route gets its own Tracks,
            ' TracksDir and signal lists.
            Dim RT As New Daten_SG_Routen
            ' Target and Color are copied as text. Start and Stop get the separator replacement,
            ' and the XML's Stop attribute lands in StopS.
            RT.Target = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).@Target
            RT.Start = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).@Start, ".", Log_Aktion)
            RT.StopS = Replace(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).@Stop, ".", Log_Aktion)
            RT.Color = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).@Color

            ' Each list under a route is stored as a Table element whose Count attribute gives the
            ' number of entries, held in attributes e0 to e(Count-1). For example, Count="3" reads
            ' e0, e1 and e2. Only the first Table under Tracks is read, and a Count of 0 adds
            ' nothing.
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("Tracks").Elements("Table").@Count
            For t = 0 To i - 1
                RT.Tracks.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("Tracks").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            ' TracksDir is read with the same Table/Count/eN pattern as Tracks. It fills its own
            ' list independently.
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("TracksDir").Elements("Table").@Count
            For t = 0 To i - 1
                RT.TracksDir.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("TracksDir").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            ' The OpenSignal and OpenSignalStat lists use the same Table/Count/eN pattern. Each is
            ' filled from its own Table.
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("OpenSignal").Elements("Table").@Count
            For t = 0 To i - 1
                RT.OpenSignal.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("OpenSignal").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("OpenSignalStat").Elements("Table").@Count
            For t = 0 To i - 1
                RT.OpenSignalStat.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("OpenSignalStat").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            ' The CloseSignal and CloseSignalStat lists are read in the same way as the open lists
            ' above.
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("CloseSignal").Elements("Table").@Count
            For t = 0 To i - 1
                RT.CloseSignal.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("CloseSignal").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            i = _XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("CloseSignalStat").Elements("Table").@Count
            For t = 0 To i - 1
                RT.CloseSignalStat.Add(_XE.Elements("Gleissystem").ElementAtOrDefault(_GleisSystem).Elements("Gleis").ElementAtOrDefault(_Index).Elements("Meldung").ElementAtOrDefault(_SG_Index).Elements("Route").ElementAtOrDefault(j).Elements("CloseSignalStat").Elements("Table").ElementAtOrDefault(0).Attribute("e" & t).Value.ToString)
            Next
            ' The route is appended only after all six of its lists are filled. Route order in the
            ' record therefore follows the order of the Route elements in the XML.
            Daten_SG.Route.Add(RT)
        Next

        ' The record is returned without being added to any collection here. Storing it is left to
        ' the caller.
        Return Daten_SG
    End Function

End Class
