' Builds one Daten_GO_Immobilie record from the XML under _XE, taken from the Immobile at position
' _Index_IM inside the Gebaeudesammlung at position _Index_GO. The short version fills only
' gsbname. The long version also takes the colour passed in, sets starting flags, and reads the
' attributes, moving parts, the four Dreibein vectors, the Modell axes and the first
' TELLAVELObject with its element tables. Decimal text is made readable for the current culture by
' swapping each '.' for the culture's own separator before it is converted. Afterwards the record
' is typed by its kollektorID or an error text is written, and it is returned as Object in both
' cases.
Option Strict On

Partial Public Class Tracks


    ''' <summary>
    ''' tatsächlicher Import xml
    ''' </summary>
    Public Function GO_Einlesen(ByVal _XE As XElement, _
                                 ByVal _Index_GO As Integer, _
                                 ByVal _Index_IM As Integer, _
                                 ByVal _Rot As Integer, ByVal _Gruen As Integer, ByVal _Blau As Integer, _
                                 ByVal _EEP_Pfad As String, _
                                 ByVal _kurzeVersion As Boolean) As Object

        'spezielle Dezimaltrennzeichen in String aus .xml
        Dim dezimalkomma As Char = String.Format("{0:0.0}", 0)(1)


        'einzelnes Gleisobjekt/ Immobile/ -kollektor - grüner Schein, Lage ...
        Dim DatenSatz_neu_GO As New Daten_GO_Immobilie


        ''' <summary>
        ''' Immobilie eintragen
        ''' </summary>
        DatenSatz_neu_GO.gsbname = _
            _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@gsbname

        ''' <summary>
        ''' lange Version lesen .xml
        ''' </summary>
        If _kurzeVersion = False Then

            '###########################################################################


            DatenSatz_neu_GO.Rot = _Rot
            ' The display colour comes from the _Rot, _Gruen and _Blau arguments, not from the
            ' XML; Rot is set just above in the same way.
            DatenSatz_neu_GO.Gruen = _Gruen
            DatenSatz_neu_GO.Blau = _Blau

            ' These flags give the loaded record its starting state: not marked, not flagged for
            ' deletion, shown, and passing the display filter.
            DatenSatz_neu_GO.Markiert = False
            DatenSatz_neu_GO.Loeschen = False
            DatenSatz_neu_GO.Anzeigen = True
            DatenSatz_neu_GO.AnzeigeFilter = True

            ' The record is read from stored XML, so it starts out counted as already saved.
            DatenSatz_neu_GO.BereitsGespeichert = True
            DatenSatz_neu_GO.BereitsGeloscht = False 'Achtung, unklar

            ' IM_Index keeps the _Index_IM used for every lookup in this function, which is the
            ' Immobile's position within its Gebaeudesammlung.
            DatenSatz_neu_GO.IM_Index = _Index_IM

            ' GebaudesammlungID is read from the enclosing Gebaeudesammlung element rather than
            ' from the Immobile; CInt throws InvalidCastException if the text is not numeric.
            DatenSatz_neu_GO.GebaudesammlungID = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).@GebaudesammlungID)

            ' TipTxt is copied as plain text, without the separator swap or any conversion.
            DatenSatz_neu_GO.TipTxt = _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@TipTxt

            ' Like the Dreibein values, these colour values get the culture's decimal separator.
            DatenSatz_neu_GO.TipBGCR = CSng(Replace( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@TipBGCR, ".", dezimalkomma))
            ' Example: under a culture that uses a comma, dezimalkomma is ',', so a stored "0.25"
            ' becomes "0,25" and CSng yields 0.25; under a culture that uses '.', Replace changes
            ' nothing.
            DatenSatz_neu_GO.TipBGCG = CSng(Replace( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@TipBGCG, ".", dezimalkomma))
            DatenSatz_neu_GO.TipBGCB = CSng(Replace( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@TipBGCB, ".", dezimalkomma))

            ' Smoke, Fire, Light, ImmoIdx and DisableShadow go straight through CInt without the
            ' separator swap.
            DatenSatz_neu_GO.Smoke = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Smoke)
            DatenSatz_neu_GO.Fire = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Fire)
            DatenSatz_neu_GO.Light = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Light)
            DatenSatz_neu_GO.ImmoIdx = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@ImmoIdx)

            ' Swim is read as a Single, so it gets the separator swap before CSng, unlike the
            ' integer fields around it.
            DatenSatz_neu_GO.Swim = CSng(Replace( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Swim, ".", dezimalkomma))

            DatenSatz_neu_GO.DisableShadow = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@DisableShadow)
            ' This is the Immobile's own kollektorID. If it is 0 here, the moving-part loop below
            ' can still replace it.
            DatenSatz_neu_GO.kollektorID = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@kollektorID)
            ' Key_Id and AlteID are both read from the same Key_Id attribute, so AlteID starts as
            ' a copy of the key found in the file.
            DatenSatz_neu_GO.Key_Id = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Key_Id)
            DatenSatz_neu_GO.AlteID = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Key_Id)
            ' DKWType decides how the Modell axes are read further down: for 1 or 2, each Achse
            ' also contributes its first nested Achse.
            DatenSatz_neu_GO.DKWType = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@DKWType)

            DatenSatz_neu_GO.weichenstellung = CInt( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@weichenstellung)
            ' Progress and Duration are stored as raw strings, with no separator swap and no
            ' number conversion.
            DatenSatz_neu_GO.Progress = CStr( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Progress)
            DatenSatz_neu_GO.Duration = CStr( _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).@Duration)

            '###########################################################################

            ''' <summary>
            ''' bewegliches Teil
            ''' </summary>
            Dim AnzahlBeweglicheTeile As Integer = _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil").Count

            ' One Daten_BeweglichesTeil is made per BeweglichesTeil child and added in document
            ' order. With no such children the loop body never runs.
            For i As Integer = 0 To AnzahlBeweglicheTeile - 1

                ' A new object is needed on each pass because the list stores references; reusing
                ' one object would make every entry the same.
                Dim DatenSatz_neu_BT As New Daten_BeweglichesTeil

                ' Parameter and Settings stay strings. Replace swaps every '.' in the text, so a
                ' text holding several decimal numbers has each of them converted to the culture's
                ' separator.
                DatenSatz_neu_BT.Parameter = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@Parameter, ".", dezimalkomma)
                DatenSatz_neu_BT.Settings = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@Settings, ".", dezimalkomma)

                ' count and teilid are converted directly with CInt, with no separator swap.
                DatenSatz_neu_BT.count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@count)
                DatenSatz_neu_BT.teilid = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@teilid)

                ' A part supplies a kollektorID only while the record's kollektorID is still 0.
                ' Example: Immobile kollektorID="0" and parts carrying 7 then 9: the first part
                ' sets both its own and the record's ID to 7, and the second part's kollektorID is
                ' then not assigned from the XML. A part carrying 0 leaves the check open for the
                ' next part.
                If DatenSatz_neu_GO.kollektorID = 0 Then

                    DatenSatz_neu_BT.kollektorID = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@kollektorID)
                    ' Writing the value into the record is what closes this If for later parts,
                    ' once the value is non-zero.
                    DatenSatz_neu_GO.kollektorID = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("BeweglichesTeil")(i).@kollektorID)

                End If

                DatenSatz_neu_GO.BeweglichesTeil.Add(DatenSatz_neu_BT)

            Next


            ''' <summary>
            ''' Dreibein
            ''' </summary>
            'Posx, -Y, -Z
            DatenSatz_neu_GO.PosX = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(0).@x, ".", dezimalkomma))
            ' The Vektor children are taken by position, so their order in the file decides which
            ' triple becomes position, direction, normal and the fourth vector. At least four are
            ' needed.
            DatenSatz_neu_GO.PosY = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(0).@y, ".", dezimalkomma))
            DatenSatz_neu_GO.PosZ = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(0).@z, ".", dezimalkomma))

            'DirX, -Y, -Z
            DatenSatz_neu_GO.DirX = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(1).@x, ".", dezimalkomma))
            ' The direction comes from the second Vektor and goes through the same swap and CDbl
            ' conversion as the position.
            DatenSatz_neu_GO.DirY = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(1).@y, ".", dezimalkomma))
            DatenSatz_neu_GO.DirZ = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(1).@z, ".", dezimalkomma))

            'NorX, -Y, -Z
            DatenSatz_neu_GO.NorX = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(2).@x, ".", dezimalkomma))
            ' The normal comes from the third Vektor.
            DatenSatz_neu_GO.NorY = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(2).@y, ".", dezimalkomma))
            DatenSatz_neu_GO.NorZ = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(2).@z, ".", dezimalkomma))

            '3.Vektor
            DatenSatz_neu_GO.BinX = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(3).@x, ".", dezimalkomma))
            ' BinX, BinY and BinZ come from the fourth Vektor, index 3.
            DatenSatz_neu_GO.BinY = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(3).@y, ".", dezimalkomma))
            DatenSatz_neu_GO.BinZ = CDbl(Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Dreibein").Elements("Vektor")(3).@z, ".", dezimalkomma))


            '###########################################################################

            ''' <summary>
            ''' Modell
            ''' </summary>
            'Tich Velocity nur DKW/ Kreuzung -> kein Dreibein, KS direkt unter Modell


            'Sektor
            Dim _count As Integer = _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Modell").Elements("Achse").Count

            ' One Daten_Modell is added per Achse under Modell, and for DKWType 1 or 2 a second
            ' one follows directly. Example: two Achse with DKWType 2 give the order Achse0, its
            ' first inner Achse, Achse1, its first inner Achse. With DKWType 0 the same XML gives
            ' only two entries.
            For i As Integer = 0 To _count - 1

                Dim DatenSatz_neu_MO As New Daten_Modell

                ' Parameter and Velocity are stored as swapped strings, not as numbers.
                DatenSatz_neu_MO.Parameter = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Modell").Elements("Achse")(i).@Parameter, ".", dezimalkomma)
                DatenSatz_neu_MO.Velocity = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Modell").Elements("Achse")(i).@Velocity, ".", dezimalkomma)

                'in Immobilie speichern
                DatenSatz_neu_GO.Modell.Add(DatenSatz_neu_MO)

                'für DKW/Kreuzung nur weicheneigenschaft
                If DatenSatz_neu_GO.DKWType = 1 Or _
                    DatenSatz_neu_GO.DKWType = 2 Then

                    ' A fresh object is required because the previous one is already in the Modell
                    ' list; writing to it would change that entry instead of adding a second one.
                    DatenSatz_neu_MO = New Daten_Modell

                    ' Only the first nested Achse, index 0, of the current Achse is read; any
                    ' further nested ones are left out.
                    DatenSatz_neu_MO.Parameter = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Modell").Elements("Achse")(i).Elements("Achse")(0).@Parameter, ".", dezimalkomma)
                    DatenSatz_neu_MO.Velocity = Replace(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("Modell").Elements("Achse")(i).Elements("Achse")(0).@Velocity, ".", dezimalkomma)

                    'in Immobilie speichern
                    DatenSatz_neu_GO.Modell.Add(DatenSatz_neu_MO)

                End If

            Next


            ''' <summary>
            ''' TELLAVELObject
            ''' </summary>
            'Versuch
            Dim anzTELLAVELObj As Integer = _
                _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject").Count

            ' Only the first TELLAVELObject is read, and only if one exists. Without one, TELLAVEL_Inhalt
            ' gets no entry.
            If anzTELLAVELObj > 0 Then

                'nur 1 je Immobile
                Dim DatenSatz_neu_TELLAVEL_Object As New Daten_TELLAVEL_Object

                ' Width, Height, id and GleissystemID are converted directly with CInt. The
                ' attribute for _ID is written in lower case, "id".
                DatenSatz_neu_TELLAVEL_Object._Width = CInt( _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).@Width)
                DatenSatz_neu_TELLAVEL_Object._Height = CInt( _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).@Height)
                DatenSatz_neu_TELLAVEL_Object._ID = CInt( _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).@id)
                DatenSatz_neu_TELLAVEL_Object._GleissystemID = CInt( _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).@GleissystemID)
                ' ITRadius gets the separator swap before CInt, so a fractional text such as
                ' "12.0" is parsed and rounded to the whole number 12 instead of failing.
                DatenSatz_neu_TELLAVEL_Object._ITRadius = CInt(Replace( _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).@ITRadius, ".", dezimalkomma))


                ' Each TELLAVELElement of the first TELLAVELObject becomes one
                ' Daten_TELLAVEL_Element in _Elemente, in document order.
                Dim anzTELLAVELElem As Integer = _
                    _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement").Count

                ' A TELLAVELObject without TELLAVELElement children is still stored, with an empty element
                ' list.
                For e As Integer = 0 To anzTELLAVELElem - 1

                    Dim DatenSatz_neu_TELLAVEL_Element As New Daten_TELLAVEL_Element

                    ' x and y are read as integers, without the separator swap.
                    DatenSatz_neu_TELLAVEL_Element._X = CInt( _
                        _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).@x)
                    DatenSatz_neu_TELLAVEL_Element._Y = CInt( _
                        _XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).@y)

                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Table As New Daten_TELLAVEL_Table

                    ' The five tables Modell, Tracks1 to Tracks4 and Signal are all read the same
                    ' way. The Count attribute of the first Table says how many attributes e0, e1
                    ' and so on to read, and their values are appended to _e in that order.
                    ' Example: Count="3" reads e0, e1 and e2.
                    Dim DatenSatz_neu_TELLAVEL_Table_Count As Integer = _
                        CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Modell").Elements("Table").@Count)

                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        ' Format(t, "0") writes t without padding, so t = 10 gives "e10".
                        Dim Dat As String = "e" & Format(t, "0")

                        ' Attribute returns Nothing when the name is absent, so each e attribute
                        ' below Count must exist for .Value to succeed.
                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Modell").Elements("Table")(0).Attribute(Dat))
                        ' Each e value must be integer text for CInt.
                        DatenSatz_neu_TELLAVEL_Table._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' _Modell receives exactly one table per element. The same holds for _Track1
                    ' to _Track4 and _Signal below.
                    DatenSatz_neu_TELLAVEL_Element._Modell.Add(DatenSatz_neu_TELLAVEL_Table)

                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Track1 As New Daten_TELLAVEL_Table

                    ' The count variable is reused: it is reassigned from the Tracks1 table before
                    ' this loop, so the Modell count does not carry over.
                    DatenSatz_neu_TELLAVEL_Table_Count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks1").Elements("Table").@Count)

                    ' The same e0 to e(Count-1) reading, now from the Tracks1 table.
                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        Dim Dat As String = "e" & Format(t, "0")

                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks1").Elements("Table")(0).Attribute(Dat))
                        DatenSatz_neu_TELLAVEL_Track1._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' The Tracks1 table goes to _Track1, again one table per element.
                    DatenSatz_neu_TELLAVEL_Element._Track1.Add(DatenSatz_neu_TELLAVEL_Track1)


                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Track2 As New Daten_TELLAVEL_Table

                    ' Tracks2 is read exactly like Tracks1, only from its own child element and
                    ' Count.
                    DatenSatz_neu_TELLAVEL_Table_Count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks2").Elements("Table").@Count)

                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        Dim Dat As String = "e" & Format(t, "0")

                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks2").Elements("Table")(0).Attribute(Dat))
                        DatenSatz_neu_TELLAVEL_Track2._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' The Tracks2 table goes to _Track2.
                    DatenSatz_neu_TELLAVEL_Element._Track2.Add(DatenSatz_neu_TELLAVEL_Track2)

                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Track3 As New Daten_TELLAVEL_Table

                    ' Tracks3 follows the same pattern, with its own Count.
                    DatenSatz_neu_TELLAVEL_Table_Count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks3").Elements("Table").@Count)

                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        Dim Dat As String = "e" & Format(t, "0")

                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks3").Elements("Table")(0).Attribute(Dat))
                        DatenSatz_neu_TELLAVEL_Track3._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' The Tracks3 table goes to _Track3.
                    DatenSatz_neu_TELLAVEL_Element._Track3.Add(DatenSatz_neu_TELLAVEL_Track3)

                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Track4 As New Daten_TELLAVEL_Table

                    ' Tracks4 follows the same pattern, with its own Count.
                    DatenSatz_neu_TELLAVEL_Table_Count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks4").Elements("Table").@Count)

                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        Dim Dat As String = "e" & Format(t, "0")

                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Tracks4").Elements("Table")(0).Attribute(Dat))
                        DatenSatz_neu_TELLAVEL_Track4._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' The Tracks4 table goes to _Track4.
                    DatenSatz_neu_TELLAVEL_Element._Track4.Add(DatenSatz_neu_TELLAVEL_Track4)

                    'élémént/teil
                    Dim DatenSatz_neu_TELLAVEL_Signal As New Daten_TELLAVEL_Table

                    ' The Signal table is the last of the five and uses the same Count and
                    ' e-attribute scheme.
                    DatenSatz_neu_TELLAVEL_Table_Count = CInt(_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Signal").Elements("Table").@Count)

                    For t As Integer = 0 To DatenSatz_neu_TELLAVEL_Table_Count - 1

                        Dim Dat As String = "e" & Format(t, "0")

                        Dim DatenSatzAttribute As XAttribute = _
                            (_XE.Elements("Gebaeudesammlung")(_Index_GO).Elements("Immobile")(_Index_IM).Elements("TELLAVELObject")(0).Elements("TELLAVELElement")(e).Elements("Signal").Elements("Table")(0).Attribute(Dat))
                        DatenSatz_neu_TELLAVEL_Signal._e.Add(CInt( _
                                DatenSatzAttribute.Value))

                    Next

                    ' The Signal table goes to _Signal, completing the five tables of this
                    ' element.
                    DatenSatz_neu_TELLAVEL_Element._Signal.Add(DatenSatz_neu_TELLAVEL_Signal)

                    ' The element is added only after all five of its tables are filled.
                    DatenSatz_neu_TELLAVEL_Object._Elemente.Add(DatenSatz_neu_TELLAVEL_Element)

                Next

                ' TELLAVEL_Inhalt gets at most one entry per call, since only TELLAVELObject(0) is
                ' read.
                DatenSatz_neu_GO.TELLAVEL_Inhalt.Add(DatenSatz_neu_TELLAVEL_Object)

            End If

            'Richtig Drehen, lange Version, auch leere Kollektoren
            DatenSatz_neu_GO.SX = CSng(DatenSatz_neu_GO.PosX / 100)
            ' SX and SY are derived from the position already read: each is divided by 100, and Y
            ' also changes sign, with CSng narrowing the Double. Example: PosX 2500 and PosY 1200
            ' give SX 25 and SY -12.
            DatenSatz_neu_GO.SY = CSng(DatenSatz_neu_GO.PosY / 100 * -1)

        End If


        ''' <summary>
        ''' Kontrolle auf unbedingt notwendige Daten
        ''' </summary>
        'notwendige Werte überprüfen, Absturz vermeiden, Tracks2.sxc
        If DatenSatz_neu_GO.kollektorID <> 0 Then DatenSatz_neu_GO.Typ = ImmoTyp.Moko
        ' Both checks use the final kollektorID, whether it came from the Immobile or from a
        ' moving part. In the short version it is never read from the XML, so the check sees
        ' whatever the new record starts with. A record without a collector is still returned; it
        ' is only reported through FehlerText_Schreiben with its gsbname.
        If DatenSatz_neu_GO.kollektorID = 0 Then FehlerText_Schreiben("Kein Kollektor in Gleisobjekt " & DatenSatz_neu_GO.gsbname)

        ' The record is returned as Object, so with Option Strict On a caller must cast it to
        ' Daten_GO_Immobilie before using its members.
        Return DatenSatz_neu_GO

    End Function


End Class
