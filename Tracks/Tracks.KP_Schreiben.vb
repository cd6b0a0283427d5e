' Adds, changes or removes one Kontakt element under a Gleissystem and Gleis inside an XElement,
' using the fields of a Daten_KP record. _Was picks the action: 1 rewrites the attributes of an
' existing contact, 2 removes it, and 3 appends a new one. Option Strict Off lets the record's
' fields be passed straight to XML attributes and to Replace, with conversion done at run time.
' DS.GleisSystemID is lowered by one for the duration of the call and raised again at the end.
Option Strict Off

Partial Public Class Tracks
    ''' <summary>
    ''' Returns -1 on failure or on any _Was other than 1, 2 or 3. On success it returns 1 for a
    ''' change, 2 for a removal, or the zero-based index of the new contact for an append. Because
    ''' an append can also return 1 or 2, the caller must read the result according to _Was.
    ''' </summary>
    Function KP_Schreiben(_XE As XElement, ByVal DS As Daten_KP, ByVal _Was As Integer) As Integer
        KP_Schreiben = -1
        ' Formats zero with one decimal place and takes the second character, which is the current
        ' culture's decimal separator. For example, "0,0" gives ',' and "0.0" gives '.'.
        Dim pkt As Char = String.Format("{0:0.0}", 0)(1)

        ' Makes GleisSystemID a zero-based index for the element lookups below. It is written back
        ' on DS itself, so the matching increment at the end of the method must not be skipped.
        DS.GleisSystemID = DS.GleisSystemID - 1        ' Anfangswert

        Dim Err1 As Exception
        Dim xxF As XElement, Err5 As Exception, LI10 As Integer, Err2 As XElement, Err11 As Exception

        If _Was = 1 Then
            ' Ändern
            KP_Schreiben = 0
            ' Every statement walks the full Gleissystem, Gleis and Kontakt path again. An index
            ' that matches no element ends in the catch, so the method returns -1.
            Try
                ' Numbers turned into text use the culture's separator, and Replace changes it to
                ' a point. On a comma culture, 2.5 becomes "2,5" and is stored as "2.5".
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Position = Replace(DS.Position, pkt, ".")
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@ParaOderAnti = DS.ParaOderAnti
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@fireOnPara = DS.fireOnPara
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@fireOnAnti = DS.fireOnAnti
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Teiler = DS.Teiler
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@ActTeiler = DS.ActTeiler
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TrainSide = DS.TrainSide
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Route = DS.Route
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Route2 = DS.Route2
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@SetType = DS.SetType
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@SetValue = DS.SetValue
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Delay = DS.Delay
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@ActDelay = DS.ActDelay
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TrainID = DS.TrainID
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TrainID2 = DS.TrainID2
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Light = DS.Light
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@LastTrainID = DS.LastTrainID
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@LastOfs = DS.LastOfs
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@ConnectF = DS.ConnectF
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@ConnectR = DS.ConnectR
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@VolDist = DS.VolDist
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@zuStellung = DS.zuStellung
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Wartender = DS.Wartender
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@AxisPos = DS.AxisPos
                ' The attribute name and the DS field name are spelled differently, and the append
                ' branch pairs them the same way.
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@AxisFilter = DS.AxisFiler
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@NameFilter = DS.NameFiler
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TrainNewName = DS.TrainNewName
                ' Gets the same separator conversion as Position. All other fields are written
                ' without it.
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@KontaktDist = Replace(DS.KontaktDist, pkt, ".")
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TrainDist = DS.TrainDist
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@LuaFn = DS.LuaFn
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Group = DS.Group
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@SignalData = DS.SignalData
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@KontaktZiel = DS.KontaktZiel
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@Wechseln = DS.Wechseln
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@clsid = DS.clsid

                ' An empty tooltip is stored as a single space. This change is also made to
                ' DS.TipTxt itself.
                If DS.TipTxt = "" Then DS.TipTxt = " "
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TipTxt = DS.TipTxt
                ' The Tip attributes are written only in this branch; the append branch does not
                ' add them.
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TipBGCB = DS.TipBGCB
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TipBGCG = DS.TipBGCG
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TipBGCR = DS.TipBGCR
                _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex).@TipShow = DS.TipShow

                ' This is reached only if every attribute above was set. The 0 assigned before the
                ' Try is always replaced by 1 or -1.
                KP_Schreiben = 1
            Catch Err1
                ' Attributes written before the failing statement keep their new values, because
                ' nothing is undone.
                KP_Schreiben = -1
            End Try

        ElseIf _Was = 2 Then
            'Löschen
            KP_Schreiben = -1
            Try
                ' Looks up the contact with the same zero-based indices as the change branch. If
                ' the index matches no element, the lookup or Remove fails and the method returns
                ' -1.
                xxF = _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(DS.KPIndex)
                xxF.Remove()
                ' 2 signals a successful removal.
                KP_Schreiben = 2
            Catch Err5
                KP_Schreiben = -1
            End Try

        ElseIf _Was = 3 Then
            KP_Schreiben = -1
            Try
                Dim kx As New XElement(_XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex))
                Err2 = _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex)
                ' The new, empty Kontakt is appended after all existing Kontakt children of this
                ' Gleis.
                Err2.Add(New XElement("Kontakt"))
                ' Since the element was appended last, its index is the count minus one. A Gleis
                ' with 3 contacts has 4 after the Add, which gives 3.
                LI10 = _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>.Count - 1
                Err2 = _XE.<Gleissystem>(DS.GleisSystemID).<Gleis>(DS.GLIndex).<Kontakt>(LI10)
                ' The new contact gets the same attributes, in the same order, as the change
                ' branch, except the Tip attributes.
                Err2.Add(New XAttribute("Position", Replace(DS.Position, pkt, ".")))
                Err2.Add(New XAttribute("ParaOderAnti", DS.ParaOderAnti))
                Err2.Add(New XAttribute("fireOnPara", DS.fireOnPara))
                Err2.Add(New XAttribute("fireOnAnti", DS.fireOnAnti))
                Err2.Add(New XAttribute("Teiler", DS.Teiler))
                Err2.Add(New XAttribute("ActTeiler", DS.ActTeiler))
                Err2.Add(New XAttribute("TrainSide", DS.TrainSide))
                Err2.Add(New XAttribute("Route", DS.Route))
                Err2.Add(New XAttribute("Route2", DS.Route2))
                Err2.Add(New XAttribute("SetType", DS.SetType))
                Err2.Add(New XAttribute("SetValue", DS.SetValue))
                Err2.Add(New XAttribute("Delay", DS.Delay))
                Err2.Add(New XAttribute("ActDelay", DS.ActDelay))
                Err2.Add(New XAttribute("TrainID", DS.TrainID))
                Err2.Add(New XAttribute("TrainID2", DS.TrainID2))
                Err2.Add(New XAttribute("Light", DS.Light))
                Err2.Add(New XAttribute("LastTrainID", DS.LastTrainID))
                Err2.Add(New XAttribute("LastOfs", DS.LastOfs))
                Err2.Add(New XAttribute("ConnectF", DS.ConnectF))
                Err2.Add(New XAttribute("ConnectR", DS.ConnectR))
                Err2.Add(New XAttribute("VolDist", DS.VolDist))
                Err2.Add(New XAttribute("zuStellung", DS.zuStellung))
                Err2.Add(New XAttribute("Wartender", DS.Wartender))
                Err2.Add(New XAttribute("AxisPos", DS.AxisPos))
                Err2.Add(New XAttribute("AxisFilter", DS.AxisFiler))
                Err2.Add(New XAttribute("NameFilter", DS.NameFiler))
                Err2.Add(New XAttribute("TrainNewName", DS.TrainNewName))
                Err2.Add(New XAttribute("KontaktDist", Replace(DS.KontaktDist, pkt, ".")))
                Err2.Add(New XAttribute("TrainDist", DS.TrainDist))
                Err2.Add(New XAttribute("LuaFn", DS.LuaFn))
                Err2.Add(New XAttribute("Group", DS.Group))
                Err2.Add(New XAttribute("SignalData", DS.SignalData))
                Err2.Add(New XAttribute("KontaktZiel", DS.KontaktZiel))
                Err2.Add(New XAttribute("Wechseln", DS.Wechseln))
                Err2.Add(New XAttribute("clsid", DS.clsid))
                ' Returns the new contact's index. For a Gleis that had no contacts this is 0,
                ' which is still different from the -1 failure value.
                KP_Schreiben = LI10
            Catch Err11
                ' If an attribute fails to be added, the Kontakt element already appended stays in
                ' the tree with only some of its attributes.
                KP_Schreiben = -1
            End Try

        End If

        ' Restores the caller's GleisSystemID. Every branch catches its own exceptions, so this
        ' line runs after each action, whether it succeeded or not.
        DS.GleisSystemID = DS.GleisSystemID + 1        ' Ende

    End Function

End Class
