' Helpers for the Tracks class that read, count and remove elements in an XElement tree, and that
' pack and unpack a 24-bit signal value. BitSetzen packs a 16-bit key and an 8-bit position into
' one integer, BitAuswerten splits such an integer back into those two parts, and KP_Pruefen uses
' both to move entries from an old key to a new one. Immo_Einlesen reads one Immobile element,
' chosen by its position and that of its Gebaeudesammlung, into a new Daten_Immobilien.
' IM_Loeschen and KL_Schreiben remove elements and report the outcome instead of throwing.
Partial Public Class Tracks

    ''' <summary>
    ''' Counts Zugverband elements under every Fuhrpark child of _XE together, giving 0 when there
    ''' are none; with no As clause the count is returned as Object.
    ''' </summary>
    Public Function ZV_Zaehlen(ByVal _XE As XElement)
        Dim _Znr As Integer = _XE.Elements("Fuhrpark").Elements("Zugverband").Count
        Return _Znr
    End Function

    ''' <summary>
    ''' Appends the error text to Fehler.log in the program's folder.
    ''' </summary>
    Public Sub FehlerText_Schreiben(ByVal _Text As String)
        ' Each entry starts with the local time in the sortable "s" format and ends with CR LF;
        ' AppendAllText creates the file when it does not exist yet.
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Fehler.log"), Now.ToString("s") & " " & _Text & vbCrLf)
    End Sub


    ''' <summary>
    ''' Returns the number unchanged when it is free, otherwise one above the largest number in the
    ''' list. With the list {3, 5}, checking 4 gives 4 and checking 5 gives 6. Max is reached only
    ''' after Contains succeeded, so an empty list never throws and returns the number as given.
    ''' </summary>
    Function Nr_Pruefen(ByVal Liste As List(Of Integer), ByVal ZuPruefendeNummer As Integer) As Integer
        Dim lNr As Integer = 0

        If Liste.Contains(ZuPruefendeNummer) = False Then
            lNr = ZuPruefendeNummer
        Else
            lNr = Liste.Max + 1
        End If


        Return lNr
    End Function

    ''' <summary>
    ''' Builds a mask with only the requested bit set. For Value 5 and BitNumber 2 the mask is 4,
    ''' and 5 And 4 = 4, so the result is True.
    ''' </summary>
    Public Function TestBit(ByVal Value As Integer, ByVal BitNumber As Integer) As Boolean
        Dim tmpInt As Integer = 1 << BitNumber

        Return ((Value And tmpInt) <> 0)
    End Function

    ''' <summary>
    ''' Splits a packed value into a two-element list: element 0 holds bits 0 to 15 (0 to 65535) and
    ''' element 1 holds bits 16 to 23 (0 to 255). Bits above 23 are dropped. For 196615 (3 * 65536 +
    ''' 7) the list is {7, 3}.
    ''' </summary>
    Public Function BitAuswerten(ByVal Wert As Integer) As List(Of Integer)

        Dim ListeBefehl As New List(Of Integer)
        Dim Bit0, Bit1, Bit2, Bit3, Bit4, Bit5, Bit6, Bit7, Bit8, Bit9, Bit10, Bit11, Bit12, Bit13, Bit14, Bit15, Bit16, Bit17, Bit18, Bit19, Bit20, Bit21, Bit22, Bit23 As Boolean
        Bit0 = TestBit(Wert, 0)
        Bit1 = TestBit(Wert, 1)
        Bit2 = TestBit(Wert, 2)
        Bit3 = TestBit(Wert, 3)
        Bit4 = TestBit(Wert, 4)
        Bit5 = TestBit(Wert, 5)
        Bit6 = TestBit(Wert, 6)
        Bit7 = TestBit(Wert, 7)
        Bit8 = TestBit(Wert, 8)
        Bit9 = TestBit(Wert, 9)
        Bit10 = TestBit(Wert, 10)
        Bit11 = TestBit(Wert, 11)
        Bit12 = TestBit(Wert, 12)
        Bit13 = TestBit(Wert, 13)
        Bit14 = TestBit(Wert, 14)
        Bit15 = TestBit(Wert, 15)
        Bit16 = TestBit(Wert, 16)
        Bit17 = TestBit(Wert, 17)
        Bit18 = TestBit(Wert, 18)
        Bit19 = TestBit(Wert, 19)
        Bit20 = TestBit(Wert, 20)
        Bit21 = TestBit(Wert, 21)
        Bit22 = TestBit(Wert, 22)
        Bit23 = TestBit(Wert, 23)
        Dim _B0 As Integer = 0

        If Bit0 Then _B0 += 1
        If Bit1 Then _B0 += 2
        If Bit2 Then _B0 += 4
        If Bit3 Then _B0 += 8
        If Bit4 Then _B0 += 16
        If Bit5 Then _B0 += 32
        If Bit6 Then _B0 += 64
        If Bit7 Then _B0 += 128
        If Bit8 Then _B0 += 256
        If Bit9 Then _B0 += 512
        If Bit10 Then _B0 += 1024
        If Bit11 Then _B0 += 2048
        If Bit12 Then _B0 += 4096
        If Bit13 Then _B0 += 8192
        If Bit14 Then _B0 += 16384
        If Bit15 Then _B0 += 32768
        ListeBefehl.Add(_B0)
        Dim _B1 As Integer = 0
        ' _B1 is still 0 here, so plain assignment gives the same result as adding.
        If Bit16 Then _B1 = 1
        If Bit17 Then _B1 += 2
        If Bit18 Then _B1 += 4
        If Bit19 Then _B1 += 8
        If Bit20 Then _B1 += 16
        If Bit21 Then _B1 += 32
        If Bit22 Then _B1 += 64
        If Bit23 Then _B1 += 128
        ListeBefehl.Add(_B1)


        Return ListeBefehl
    End Function
    '   0.Byte Befehl - erste 16Bit 
    '1.Byte Befehl letzen 8Bit
    Public Function BitSetzen(ByVal KeyID As Integer, ByVal Stellung As Integer) As Integer
        Dim tmpIntTechPunktKey As Integer
        tmpIntTechPunktKey = 0
        Dim Bit0, Bit1, Bit2, Bit3, Bit4, Bit5, Bit6, Bit7, Bit8, Bit9, Bit10, Bit11, Bit12, Bit13, Bit14, Bit15, Bit16, Bit17, Bit18, Bit19, Bit20, Bit21, Bit22, Bit23 As Boolean
        Bit0 = TestBit(KeyID, 0)
        Bit1 = TestBit(KeyID, 1)
        Bit2 = TestBit(KeyID, 2)
        Bit3 = TestBit(KeyID, 3)
        Bit4 = TestBit(KeyID, 4)
        Bit5 = TestBit(KeyID, 5)
        Bit6 = TestBit(KeyID, 6)
        Bit7 = TestBit(KeyID, 7)
        Bit8 = TestBit(KeyID, 8)
        Bit9 = TestBit(KeyID, 9)
        Bit10 = TestBit(KeyID, 10)
        Bit11 = TestBit(KeyID, 11)
        Bit12 = TestBit(KeyID, 12)
        Bit13 = TestBit(KeyID, 13)
        Bit14 = TestBit(KeyID, 14)
        Bit15 = TestBit(KeyID, 15)
        ' Stellung
        Bit16 = TestBit(Stellung, 0)
        Bit17 = TestBit(Stellung, 1)
        Bit18 = TestBit(Stellung, 2)
        Bit19 = TestBit(Stellung, 3)
        Bit20 = TestBit(Stellung, 4)
        Bit21 = TestBit(Stellung, 5)
        Bit22 = TestBit(Stellung, 6)
        Bit23 = TestBit(Stellung, 7)

        If Bit0 Then tmpIntTechPunktKey += 1
        If Bit1 Then tmpIntTechPunktKey += 2
        If Bit2 Then tmpIntTechPunktKey += 4
        If Bit3 Then tmpIntTechPunktKey += 8
        If Bit4 Then tmpIntTechPunktKey += 16
        If Bit5 Then tmpIntTechPunktKey += 32
        If Bit6 Then tmpIntTechPunktKey += 64
        If Bit7 Then tmpIntTechPunktKey += 128
        If Bit8 Then tmpIntTechPunktKey += 256
        If Bit9 Then tmpIntTechPunktKey += 512
        If Bit10 Then tmpIntTechPunktKey += 1024
        If Bit11 Then tmpIntTechPunktKey += 2048
        If Bit12 Then tmpIntTechPunktKey += 4096
        If Bit13 Then tmpIntTechPunktKey += 8192
        If Bit14 Then tmpIntTechPunktKey += 16384
        If Bit15 Then tmpIntTechPunktKey += 32768
        If Bit16 Then tmpIntTechPunktKey += 65536
        If Bit17 Then tmpIntTechPunktKey += 131072
        If Bit18 Then tmpIntTechPunktKey += 262144
        If Bit19 Then tmpIntTechPunktKey += 524288
        If Bit20 Then tmpIntTechPunktKey += 1048576
        If Bit21 Then tmpIntTechPunktKey += 2097152
        If Bit22 Then tmpIntTechPunktKey += 4194304
        If Bit23 Then tmpIntTechPunktKey += 8388608

        Return tmpIntTechPunktKey
    End Function


    ''' <summary>
    ''' ListeKP is late bound, so each item needs a readable and writable SignalData member. A
    ''' SignalData of 0 is skipped. When the key part equals AlteNummer, it is replaced by
    ''' NeueNummer and the position byte is kept. SignalData 196615 with AlteNummer 7 and NeueNummer
    ''' 9 becomes 196617.
    ''' </summary>
    Public Sub KP_Pruefen(ByVal AlteNummer As Integer, ByVal NeueNummer As Integer, ByVal ListeKP As Object)
        For Each KP In ListeKP
            If Not KP.SignalData = 0 Then
                Dim KPBefehle = BitAuswerten(KP.SignalData)
                If KPBefehle(0) = AlteNummer Then
                    KP.SignalData = BitSetzen(NeueNummer, KPBefehle(1))
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Only items whose SetType is 1024 are touched. Their SetValue holds the number directly, so
    ''' it is compared and replaced without any bit packing.
    ''' </summary>
    Public Sub KP_Pruefen_DKW(ByVal AlteNummer As Integer, ByVal NeueNummer As Integer, ByVal ListeKP As Object)
        For Each KP In ListeKP
            If KP.SetType = 1024 Then
                If KP.SetValue = AlteNummer Then
                    KP.SetValue = NeueNummer
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Picks the _ID-th Gebaeudesammlung child by zero-based position and counts its Immobile
    ''' children. An _ID past the end makes the call throw instead of returning 0.
    ''' </summary>
    Public Function _IM_Zaehlen(ByVal _XE As XElement, ByVal _ID As Integer)

        Dim _Xe1 = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile").Count

        Return _Xe1
    End Function

    Public Function Immo_Einlesen(ByVal _XE As XElement, ByVal _ID As Integer, ByVal _Aktuell As Integer)
        ' Formats 0 with the pattern "0.0" in the current culture and takes the middle character,
        ' which is that culture's decimal separator.
        Dim Dezimalzeichen As Char = String.Format("{0:0.0}", 0) _
           .Substring(1, 1)
        Dim _Immo_Ladeliste As New Daten_Immobilien
        Dim _Immo As New Immo
        _Immo.Modell = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Modell").Value
        _Immo.gsbname = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("gsbname")
        _Immo.Smoke = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("Smoke")
        _Immo.Fire = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("Fire")
        _Immo.Light = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("Light")
        _Immo.ImmoIdx = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("ImmoIdx")
        _Immo.Treeshake = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("TreeShake")
        _Immo.ITRadius = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("ITRadius")
        _Immo.u1 = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("u1")
        _Immo.u2 = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("u2")
        _Immo.kollektorID = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Attribute("kollektorID")

        ' Only the position vector, the first Vektor under Dreibein, has its "." replaced by the
        ' culture's separator. Start 1 and count -1 make Replace change every occurrence.
        _Immo.PosX = Replace(_XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(0).Attribute("x"), ".", Dezimalzeichen, 1, -1)
        _Immo.PosY = Replace(_XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(0).Attribute("y"), ".", Dezimalzeichen, 1, -1)
        _Immo.PosZ = Replace(_XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(0).Attribute("z"), ".", Dezimalzeichen, 1, -1)

        ' The second to fourth Vektor elements are assigned as read, with "." left in place.
        ' Vektor indices are positions, so the Dreibein must list them in this order.
        _Immo.DirX = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(1).Attribute("x")
        _Immo.DirY = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(1).Attribute("y")
        _Immo.DirZ = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(1).Attribute("z")

        _Immo.NorX = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(2).Attribute("x")
        _Immo.NorY = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(2).Attribute("y")
        _Immo.NorZ = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(2).Attribute("z")

        _Immo.BinX = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(3).Attribute("x")
        _Immo.BinY = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(3).Attribute("y")
        _Immo.BinZ = _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_Aktuell).Elements("Dreibein").Elements("Vektor")(3).Attribute("z")
        ' The returned Daten_Immobilien is newly created for each call and holds only this one
        ' Immo.
        _Immo_Ladeliste.Immobilien.Add(_Immo)

        Return _Immo_Ladeliste
    End Function
    ''' <summary>
    ''' Removes the Immobile element at position _I in the _ID-th Gebaeudesammlung. Any exception,
    ''' for example an index past the end, is caught and reported as False. True means Remove ran.
    ''' </summary>
    Public Function IM_Loeschen(ByVal _XE As XElement, ByVal _ID As Integer, ByVal _I As String) As Boolean
        Dim _Bool As Boolean = False
        Try
            _XE.Elements("Gebaeudesammlung")(_ID).Elements("Immobile")(_I).Remove()
            _Bool = True
        Catch
            _Bool = False
        End Try

        Return _Bool
    End Function

    ''' <summary>
    ''' Only _Was = 2 does anything: the Kollektor child of _XE at _ER.KLIndex is removed, and 2 is
    ''' returned. Any other _Was value, or a failed removal, returns -1.
    ''' </summary>
    Public Function KL_Schreiben(ByVal _XE As XElement, ByVal _ER As Daten_Kollektor, ByVal _Was As Integer)
        Dim _Bool As Integer = -1
        If _Was = 2 Then
            Try
                _XE.Elements("Kollektor")(_ER.KLIndex).Remove()
                _Bool = 2
            Catch ex As Exception
                _Bool = -1
            End Try
        End If
        Return _Bool
    End Function


End Class
