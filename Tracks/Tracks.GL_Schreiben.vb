' Writes one track piece's data from a Daten_Gleis record into an XML layout tree, where each
' Gleissystem element holds an ordered list of Gleis elements addressed by DS.GleisSystemID and
' DS.Index. The _Was argument picks one of three paths: overwrite the attributes and child nodes
' of an existing piece, remove an existing piece, or build a complete new piece at the end of its
' system. The Loeschen and BereitsGespeichert flags must match the chosen path, otherwise the tree
' is left untouched. GleisSystemID is lowered by one on entry to serve as a zero-based position
' and raised again before the function returns.
Option Explicit On

Partial Public Class Tracks


    ''' <summary>
    ''' Writes one track piece into the layout tree. _Was selects the action: 1 updates an existing
    ''' piece, 2 removes it, 3 appends a new one. Case 1 returns 1 on success, 0 when the flags do
    ''' not allow an update, and -1 on any error. Case 2 returns 2 when the piece is removed, case 3
    ''' returns 3 when it is appended. Any other _Was value returns -1.
    ''' </summary>
    Public Function GL_Schreiben(ByVal _XE As XElement, ByVal DS As Daten_Gleis, ByVal _Was As Integer) As Integer
        ' DS.GleisSystemID counts from 1 while ElementAtOrDefault counts from 0, so a value of 1
        ' selects the first Gleissystem. Every path, failures included, reaches a matching
        ' increment, either at the end of case 3 or just before the final return, so the field
        ' ends with the value it came in with.
        DS.GleisSystemID -= 1
        ' Default result; it stays -1 for an unknown _Was and for case 2 when the flags do not
        ' match.
        GL_Schreiben = -1
        Dim Gef As XElement
        ' Formatting zero with one decimal gives "0.0" or "0,0", so character 1 is the current
        ' culture's decimal separator. Case 1 turns CStr output, which follows that culture, into
        ' dot-separated text: under a comma culture CStr(1.5) gives "1,5" and the stored attribute
        ' becomes "1.5"; under a dot culture the Replace calls change nothing.
        Dim separator As Char = String.Format("{0:0.0}", 0)(1)
        Select Case _Was
            Case 1              'Bestehenden GleisModifizieren
                ' Case 1 starts at 0 so that a record marked for deletion, or one not yet saved,
                ' reports "no update" rather than an error.
                GL_Schreiben = 0
                ' Only a record that is already in the tree and not marked for deletion may be
                ' overwritten; unsaved records belong to case 3 and deleted ones to case 2.
                If (DS.Loeschen = False) And (DS.BereitsGespeichert = True) Then
                    ' If GleisSystemID points past the last Gleissystem, ElementAtOrDefault yields
                    ' Nothing and the Elements call on it throws, which the Catch turns into -1.
                    ' Attributes written before a failure stay written, so a failed update can
                    ' leave the piece partly changed.
                    Try
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@GleisID = Replace(CStr(DS.GleisID), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@clsid = DS.clsid
                        ' data is already a string yet still goes through Replace, so under a
                        ' comma culture every comma inside it is stored as a dot.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@data = Replace(DS.data, separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@scale = Replace(CStr(DS.scale), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@ElectSideS = Replace(CStr(DS.ElectSideS), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@ElectSideE = Replace(CStr(DS.ElectSideE), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@weichenstellung = Replace(CStr(DS.weichenstellung), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@SignalData = Replace(CStr(DS.SignalData), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@NextSigFn1 = Replace(CStr(DS.NextSigFn1), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@NextSigFn2 = Replace(CStr(DS.NextSigFn2), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@NextSigFn3 = Replace(CStr(DS.NextSigFn3), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@NextSigFn4 = Replace(CStr(DS.NextSigFn4), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@NextSigFn5 = Replace(CStr(DS.NextSigFn5), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@Mode = Replace(CStr(DS.Mode), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@stil = Replace(CStr(DS.stil), separator, ".")
                        ' gsbname is written as is and u3 only through CStr, both without
                        ' separator replacement.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@gsbname = DS.gsbname
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@u3 = CStr(DS.u3)
                        ' Key_Id is always written in an update, while the tooltip attributes
                        ' below are written only when it is positive; a zero or negative key
                        ' leaves any existing Tip attributes unchanged.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@Key_Id = Replace(CStr(DS.Key_ID), separator, ".")
                        If DS.Key_ID > 0 Then
                            _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@TipBGCR = Replace(CStr(DS.TipBGCR), separator, ".")
                            _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@TipBGCG = Replace(CStr(DS.TipBGCG), separator, ".")
                            _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@TipBGCB = Replace(CStr(DS.TipBGCB), separator, ".")
                            _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@TipShow = Replace(CStr(DS.TipShow), separator, ".")
                            _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).@TipTxt = DS.TipTxt
                        End If
                        ' Sets the text of the piece's first KontaktZiel child.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("KontaktZiel").Value = Replace(CStr(DS.KontaktZiel), separator, ".")
                        ' The four Vektor children of Dreibein are addressed only by position: 0
                        ' holds the position, 1 the direction, 2 the normal and 3 the binormal,
                        ' the same order in which case 3 creates them. Reordering those children
                        ' in the file would mix up the vectors written here.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(0).@x = Replace(CStr(DS.PosX), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(0).@y = Replace(CStr(DS.PosY), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(0).@z = Replace(CStr(DS.PosZ), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(1).@x = Replace(CStr(DS.DirX), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(1).@y = Replace(CStr(DS.DirY), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(1).@z = Replace(CStr(DS.DirZ), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(2).@x = Replace(CStr(DS.NorX), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(2).@y = Replace(CStr(DS.NorY), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(2).@z = Replace(CStr(DS.NorZ), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(3).@x = Replace(CStr(DS.BinX), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(3).@y = Replace(CStr(DS.BinY), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Dreibein").Elements("Vektor").ElementAtOrDefault(3).@z = Replace(CStr(DS.BinZ), separator, ".")
                        ' Applied to an Elements sequence, the attribute setter acts on the first
                        ' matching child, so only one Anfangsfuehrungsverdrehung and one
                        ' Charakteristik element per piece are updated.
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Anfangsfuehrungsverdrehung").@Wert = Replace(CStr(DS.Anfangfuehrungsverdrehung), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Charakteristik").@Kruemmung = Replace(CStr(DS.Kruemmung), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Charakteristik").@Torsion = Replace(CStr(DS.Torsion), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Charakteristik").@Fuehrungsverdrehung = Replace(CStr(DS.Fuehrungsverdrehung), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Charakteristik").@Kurve = Replace(CStr(DS.Kurve), separator, ".")
                        _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index).Elements("Charakteristik").@Laenge = Replace(CStr(DS.Laenge), separator, ".")
                        ' 1 is set only after every write above has succeeded.
                        GL_Schreiben = 1
                    Catch ex As Exception
                        GL_Schreiben = -1
                    End Try
                End If
            Case 2              'Bestehenden Gleis löschen, andere folgen dann an die Stelle des gelöschten
                ' Only a piece that was already saved and is marked for deletion is removed;
                ' otherwise the result stays -1 from the start of the function, not 0 as in case
                ' 1.
                If (DS.Loeschen = True) And (DS.BereitsGespeichert = True) Then
                    Try
                        ' A missing system or piece makes Gef Nothing, and the Remove call on it
                        ' throws, which ends as -1.
                        Gef = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(DS.Index)
                        ' After removal each later Gleis in the same system moves down one
                        ' position, so an index the caller holds for a following piece now points
                        ' one piece further: after removing index 3, the former index 4 is found
                        ' at 3.
                        Gef.Remove()
                        GL_Schreiben = 2
                    Catch ex As Exception
                        GL_Schreiben = -1
                    End Try
                End If
            Case 3                      'hinzufügen eines neuen Gleises am Ende
                GL_Schreiben = -1
                ' Only a record not yet saved and not marked for deletion is appended.
                If (DS.Loeschen = False) And (DS.BereitsGespeichert = False) Then
                    Try
                        ' Count is taken before the new element is added, so it equals the
                        ' position the new Gleis will have: with 5 pieces Ende is 5 and the new
                        ' piece becomes the sixth, at index 5. This holds because Add places the
                        ' new Gleis after all existing children of the system.
                        Dim Ende As Integer = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").Count()
                        Dim Gleisanhang As XElement = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID)
                        Gleisanhang.Add(New XElement("Gleis"))
                        ' Re-reads the freshly appended Gleis by that index and builds on it from
                        ' here.
                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende)
                        ' Values are passed to XAttribute as objects rather than as CStr text, and
                        ' XAttribute formats them itself, so no separator replacement is applied
                        ' in this case.
                        Gleisanhang.Add(New XAttribute("GleisID", DS.GleisID))
                        Gleisanhang.Add(New XAttribute("clsid", DS.clsid))
                        Gleisanhang.Add(New XAttribute("data", DS.data))
                        Gleisanhang.Add(New XAttribute("scale", DS.scale))
                        Gleisanhang.Add(New XAttribute("ElectSideS", DS.ElectSideS))
                        Gleisanhang.Add(New XAttribute("ElectSideE", DS.ElectSideE))
                        ' Unlike case 1, the switch, signal, mode and key attributes are written
                        ' only when Key_ID is nonzero, and no Tip attributes are created at all.
                        If DS.Key_ID <> 0 Then
                            Gleisanhang.Add(New XAttribute("weichenstellung", DS.weichenstellung))
                            Gleisanhang.Add(New XAttribute("SignalData", DS.SignalData))
                            Gleisanhang.Add(New XAttribute("NextSigFn1", DS.NextSigFn1))
                            Gleisanhang.Add(New XAttribute("NextSigFn2", DS.NextSigFn2))
                            Gleisanhang.Add(New XAttribute("NextSigFn3", DS.NextSigFn3))
                            Gleisanhang.Add(New XAttribute("NextSigFn4", DS.NextSigFn4))
                            Gleisanhang.Add(New XAttribute("NextSigFn5", DS.NextSigFn5))
                            Gleisanhang.Add(New XAttribute("Mode", DS.Mode))
                            Gleisanhang.Add(New XAttribute("Key_Id", DS.Key_ID))
                        End If
                        Gleisanhang.Add(New XAttribute("stil", DS.stil))
                        Gleisanhang.Add(New XAttribute("gsbname", DS.gsbname))
                        Gleisanhang.Add(New XAttribute("u3", DS.u3))
                        ' Empty container elements are created first, in the order Dreibein,
                        ' Anfangsfuehrungsverdrehung, Charakteristik, KontaktZiel, and are located
                        ' again below to receive their attributes.
                        Gleisanhang.Add(New XElement("Dreibein"))
                        Gleisanhang.Add(New XElement("Anfangsfuehrungsverdrehung"))
                        Gleisanhang.Add(New XElement("Charakteristik"))
                        Gleisanhang.Add(New XElement("KontaktZiel", DS.KontaktZiel))

                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Dreibein").ElementAtOrDefault(0)
                        ' Each Vektor gets a text label as content; case 1 later finds them only
                        ' by position, not by this text.
                        Gleisanhang.Add(New XElement("Vektor", "Pos"))
                        Gleisanhang.Add(New XElement("Vektor", "Dir"))
                        Gleisanhang.Add(New XElement("Vektor", "Nor"))
                        Gleisanhang.Add(New XElement("Vektor", "Bin"))

                        ' Each block walks from _XE down to the new piece at index Ende again and
                        ' takes the Vektor at the given position, 0 for position through 3 for
                        ' binormal.
                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Dreibein").ElementAtOrDefault(0).Elements("Vektor").ElementAtOrDefault(0)
                        Gleisanhang.Add(New XAttribute("x", DS.PosX))
                        Gleisanhang.Add(New XAttribute("y", DS.PosY))
                        Gleisanhang.Add(New XAttribute("z", DS.PosZ))

                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Dreibein").ElementAtOrDefault(0).Elements("Vektor").ElementAtOrDefault(1)
                        Gleisanhang.Add(New XAttribute("x", DS.DirX))
                        Gleisanhang.Add(New XAttribute("y", DS.DirY))
                        Gleisanhang.Add(New XAttribute("z", DS.DirZ))

                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Dreibein").ElementAtOrDefault(0).Elements("Vektor").ElementAtOrDefault(2)
                        Gleisanhang.Add(New XAttribute("x", DS.NorX))
                        Gleisanhang.Add(New XAttribute("y", DS.NorY))
                        Gleisanhang.Add(New XAttribute("z", DS.NorZ))

                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Dreibein").ElementAtOrDefault(0).Elements("Vektor").ElementAtOrDefault(3)
                        Gleisanhang.Add(New XAttribute("x", DS.BinX))
                        Gleisanhang.Add(New XAttribute("y", DS.BinY))
                        Gleisanhang.Add(New XAttribute("z", DS.BinZ))

                        ' Fills the single Anfangsfuehrungsverdrehung element created above with
                        ' its Wert.
                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Anfangsfuehrungsverdrehung").ElementAtOrDefault(0)
                        Gleisanhang.Add(New XAttribute("Wert", DS.Anfangfuehrungsverdrehung))

                        ' The five track characteristics go onto the one Charakteristik element,
                        ' matching the attributes case 1 later updates.
                        Gleisanhang = _XE.Elements("Gleissystem").ElementAtOrDefault(DS.GleisSystemID).Elements("Gleis").ElementAtOrDefault(Ende).Elements("Charakteristik").ElementAtOrDefault(0)
                        Gleisanhang.Add(New XAttribute("Kruemmung", DS.Kruemmung))
                        Gleisanhang.Add(New XAttribute("Torsion", DS.Torsion))
                        Gleisanhang.Add(New XAttribute("Fuehrungsverdrehung", DS.Fuehrungsverdrehung))
                        Gleisanhang.Add(New XAttribute("Kurve", DS.Kurve))
                        Gleisanhang.Add(New XAttribute("Laenge", DS.Laenge))

                        GL_Schreiben = 3

                        ' Case 3 restores GleisSystemID and returns here itself, so the shared
                        ' increment below is reached in this case only when the flags do not match
                        ' or the Catch ran.
                        DS.GleisSystemID += 1
                        Return GL_Schreiben
                    Catch ex As Exception
                        ' A failure partway leaves the partly built Gleis in the tree, while the
                        ' result is -1.
                        GL_Schreiben = -1
                    End Try
                End If
        End Select
        ' Restores the value lowered on entry for cases 1 and 2, unknown _Was values, and case 3
        ' when it did not return early.
        DS.GleisSystemID += 1
        Return GL_Schreiben

    End Function
End Class
