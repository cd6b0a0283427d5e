' Reads a model catalogue of INI files and layout XML files, and returns lists of model names,
' scan paths, movable-axis labels and single settings. KonLesen takes the section prefix from the
' header line of an object file and walks the numbered sections that follow. ScanPath returns a
' fixed-shape block of one section's path settings. The axis methods read and write the FileInfo
' section of the INI file next to a 3DM model. Anlage_Einlesen picks one part of a layout XML by
' name and collects its distinct model names.
Imports System.Data.SQLite
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.OleDb
Partial Public Class EepInstallLocator
    'Temporäres Einlesen der Objektdateien
    Public Function KonLesen(ByVal Suchpfad As String) As List(Of String)
        Dim Nummer As String
        Dim Abschnitt As String
        Dim Schlüssel As String
        Dim strSET As String
        Dim ret As Integer

        Schlüssel = New String(" ", 1024)
        ret = 0
        Dim inifile As StreamReader
        Dim ListKonDaten As New List(Of String)
        ' The reader only fetches the header line and is closed at once; every later lookup reads
        ' the file again by its path through the profile call.
        inifile = New StreamReader(Suchpfad)
        'Einlesen des Konfigurationskopfes
        strSET = Replace(inifile.ReadLine, "[", "")
        strSET = Replace(strSET, "]", "")

        ' Brackets are stripped and the last three characters are cut off, leaving the prefix, so
        ' a header "[Gleis001]" gives "Gleis".
        strSET = Left(strSET, strSET.Length - 3)
        inifile.Close()
        inifile.Dispose()
        inifile = Nothing

        'Einlesen der Dateinamen
        For i As Integer = 1 To 3000
            ' The number is padded to three digits to match the section names, so i = 7 asks for
            ' section "Gleis007".
            Nummer = Format(i, "000")
            Abschnitt = strSET & Nummer
            ret = GetPrivateProfileString(Abschnitt, "Name", Nothing, Schlüssel, Schlüssel.Length, Suchpfad)
            ' ret is taken as the length of the value in the 1024-character buffer, so only that
            ' many characters are kept; the first section without a Name ends the scan, and later
            ' numbered sections are never read.
            If ret > 0 Then
                ListKonDaten.Add(Left(Schlüssel, ret))
            Else 'Abbruch wenn keine Einträge mehr vorhanden sind
                Exit For
            End If
        Next

        Return ListKonDaten
    End Function
    'Einlesen der Pfadbedingungen
    Public Function ScanPath(ByVal SuchDatei As String, ByVal Ueberschrift As String) As List(Of String)
        Dim ListKonDaten As New List(Of String)
        Dim Schlüssel As String
        Dim strSET As String
        Dim ret As Integer
        Dim strSET1 As String
        Schlüssel = New String(" ", 1024)
        ret = 0
        strSET = ""
        strSET1 = ""
        strSET = Ueberschrift
        'Kopfdaten
        ret = GetPrivateProfileString(strSET, "Name_GER", Nothing, Schlüssel, Schlüssel.Length, SuchDatei)
        ' Missing keys give ret = 0 and add an empty string, so the list always holds 23 entries
        ' in fixed order: Name_GER, FilterSection, Types, then ScanPath1 to ScanPath20 at
        ' positions 3 to 22.
        ListKonDaten.Add(Left(Schlüssel, ret))
        ret = GetPrivateProfileString(strSET, "FilterSection", Nothing, Schlüssel, Schlüssel.Length, SuchDatei)
        ListKonDaten.Add(Left(Schlüssel, ret))
        ret = GetPrivateProfileString(strSET, "Types", Nothing, Schlüssel, Schlüssel.Length, SuchDatei)
        ListKonDaten.Add(Left(Schlüssel, ret))
        For i As Integer = 1 To 20
            strSET1 = "ScanPath" & i
            ret = GetPrivateProfileString(strSET, strSET1, Nothing, Schlüssel, Schlüssel.Length, SuchDatei)
            ListKonDaten.Add(Left(Schlüssel, ret))
        Next
        Return ListKonDaten
    End Function
    'Einlesen der Modellpfade
    Public Function INI_Modell_Achse_Lesen(ByVal Suchpfad As String) As List(Of String)
        ' The path is upper-cased before ".3DM" is swapped for ".INI", so a lower-case extension
        ' matches too: "Lok.3dm" becomes "LOK.INI". The swap hits every ".3DM" in the path, not
        ' just the extension.
        Suchpfad = UCase(Suchpfad)
        Suchpfad = Replace(Suchpfad, ".3DM", ".INI")
        Dim Achse As List(Of String)

        Achse = New List(Of String)


        Dim trennzeichnen As String
        Dim strLine As String
        Dim zwischenspeicher As String
        Dim Name As String
        Dim Name2 As String

        trennzeichnen = "-#-"
        strLine = ""
        zwischenspeicher = ""
        Name = "MovAxis"
        Name2 = "_GER"
        Dim sRet As String
        sRet = New String(" ", 1024)
        Dim ret As Integer
        ret = 0

        ' All 100 keys MovAxis1_GER to MovAxis100_GER are tried; gaps do not stop the loop.
        For i As Integer = 1 To 100
            strLine = Name & i & Name2
            ret = GetPrivateProfileString("FileInfo", strLine, Nothing, sRet, sRet.Length, Suchpfad)
            If ret > 0 Then
                zwischenspeicher = Left(sRet, ret)
                ' The axis number is kept in front of the label, so axis 3 labelled "Door" becomes
                ' "3-#-Door", and callers can split on "-#-" to get the number back even when
                ' numbers are skipped.
                Achse.Add(i & trennzeichnen & zwischenspeicher)
            End If

        Next
        Return Achse
    End Function
    'Schreiben der Modellpfade
    Public Sub INI_Modell_Achse_Schreiben(ByVal Datei As String, ByVal Achse As String, ByVal Wert As String)
        Dim erg As Integer
        ' Unlike the read method, this does not convert the path, so Datei must already name the
        ' INI file. The key is used as given, and the result code is not checked.
        erg = WritePrivateProfileString("FileInfo", Achse, Wert, Datei)
    End Sub
    'Einlesen der Segmentbezeichnungen
    Public Function Anlage_Einlesen(ByVal AnlagenName As String, ByVal Segment As String, ByVal ID As Integer) As List(Of String)
        Dim xmlnamespace As XNamespace
        ' An empty namespace makes every name below match elements without a namespace.
        xmlnamespace = ""
        Dim xmlgleis As XName = xmlnamespace.GetName("Gleis")
        Dim xmlgleissystem As XName = xmlnamespace.GetName("Gleissystem")
        Dim xmlmeldung As XName = xmlnamespace.GetName("Meldung")
        Dim xmlattributname As XName = xmlnamespace.GetName("gsbname")
        Dim xmlname1 As XName = xmlnamespace.GetName("name")
        Dim xmGebaeude As XName = xmlnamespace.GetName("Immobile")
        Dim xmGebaeudeSammlung As XName = xmlnamespace.GetName("Gebaeudesammlung")
        Dim xmlgoods As XName = xmlnamespace.GetName("Goods")
        Dim xmlgood As XName = xmlnamespace.GetName("Good")
        Dim xmlfuhrpark As XName = xmlnamespace.GetName("Fuhrpark")
        Dim xmlzugverband As XName = xmlnamespace.GetName("Zugverband")
        Dim xmlrollmaterial As XName = xmlnamespace.GetName("Rollmaterial")
        Dim xmlattribut As XName = xmlnamespace.GetName("typ")
        Dim xmlelement As XElement

        Dim ListeRollmaterial As List(Of String)
        Dim Modellname As String
        Dim tmpmodellname As String
        Dim knotenanzahl As Integer
        Dim knotenanzahl_gebaeude As Integer
        Dim knotenanzahl_goods As Integer
        Dim knotenanzahl_rollmaterial As Integer
        Dim zugverbandanzahl As Integer
        Dim i, j As Integer
        Dim k As Integer
        Dim sg_Anzahl As Integer
        xmlelement = XElement.Load(AnlagenName)
        ListeRollmaterial = New List(Of String)
        Modellname = ""
        ' Segment must equal one of four exact strings; any other value returns an empty list. ID
        ' picks which Gleissystem or Gebaeudesammlung element is read, and is ignored for goods
        ' and rolling stock.
        If Segment = "Gleis" Then
            sg_Anzahl = 0
            Try
                ' If the ID is out of range, the lookup throws and the count is set to 0, so the
                ' result is empty instead of an error.
                sg_Anzahl = xmlelement.Elements(xmlgleissystem)(ID).Elements(xmlgleis).Count
            Catch
                sg_Anzahl = 0
            End Try
            If sg_Anzahl > 0 Then
                For i = 0 To sg_Anzahl - 1
                    knotenanzahl = xmlelement.Elements(xmlgleissystem)(ID).Elements(xmlgleis)(i).Elements(xmlmeldung).Count
                    Modellname = xmlelement.Elements(xmlgleissystem)(ID).Elements(xmlgleis)(i).@gsbname
                    ' A track with no gsbname is skipped as a whole, so the names of its Meldung
                    ' children are not collected either.
                    If Modellname = vbNullString Then Continue For
                    If ListeRollmaterial.Contains(Modellname) = False Then
                        ListeRollmaterial.Add(Modellname)
                    End If
                    If knotenanzahl > 0 Then
                        For j = 0 To knotenanzahl - 1
                            tmpmodellname = xmlelement.Elements(xmlgleissystem)(ID).Elements(xmlgleis)(i).Elements(xmlmeldung)(j).@name
                            If ListeRollmaterial.Contains(tmpmodellname) = False Then
                                ListeRollmaterial.Add(tmpmodellname)
                            End If
                        Next
                    End If
                Next
            End If
        End If
        If Segment = "Immobilie" Then
            'Einlesen der verfügbaren Gebäudemodllnamen innerhalb der Immobiliensammlung
            'weitere Immobilien befinden sich über die Importpfad und Adressdatein
            Try
                ' Any exception in this block is swallowed, so the caller gets whatever names were
                ' gathered before it.
                knotenanzahl_gebaeude = xmlelement.Elements(xmGebaeudeSammlung)(ID).Elements(xmGebaeude).Count
                If knotenanzahl_gebaeude > 0 Then
                    For j = 0 To knotenanzahl_gebaeude - 1
                        Modellname = xmlelement.Elements(xmGebaeudeSammlung)(ID).Elements(xmGebaeude)(j).@gsbname
                        If ListeRollmaterial.Contains(Modellname) = False Then
                            ListeRollmaterial.Add(Modellname)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End If
        If Segment = "Güter" Then
            Try
                ' All Goods elements are flattened together, so Good entries from every Goods
                ' container are counted and indexed as one sequence.
                knotenanzahl_goods = xmlelement.Elements(xmlgoods).Elements(xmlgood).Count
                If knotenanzahl_goods > 0 Then
                    For j = 0 To knotenanzahl_goods - 1
                        Modellname = xmlelement.Elements(xmlgoods).Elements(xmlgood)(j).@gsbname
                        If ListeRollmaterial.Contains(Modellname) = False Then
                            ListeRollmaterial.Add(Modellname)
                        End If

                    Next
                End If
            Catch ex As Exception
            End Try
        End If
        If Segment = "Rollmaterial" Then
            Try
                zugverbandanzahl = xmlelement.Elements(xmlfuhrpark).Elements(xmlzugverband).Count
                If zugverbandanzahl > 0 Then
                    For k = 0 To zugverbandanzahl - 1
                        knotenanzahl_rollmaterial = xmlelement.Elements(xmlfuhrpark).Elements(xmlzugverband)(k).Elements(xmlrollmaterial).Count
                        For i = 0 To knotenanzahl_rollmaterial - 1
                            Modellname = xmlelement.Elements(xmlfuhrpark).Elements(xmlzugverband)(k).Elements(xmlrollmaterial)(i).@typ
                            ' Rolling-stock types get the "\Rollmaterial\" prefix, so "BR 01"
                            ' becomes "\Rollmaterial\BR 01". The same type used in several trains
                            ' is listed only once.
                            If ListeRollmaterial.Contains("\Rollmaterial\" & Modellname) = False Then
                                ListeRollmaterial.Add("\Rollmaterial\" & Modellname)
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try
        End If

        ' Each branch adds a name only if the list does not already hold it, so the list keeps the
        ' order in which each distinct name first appears.
        Return ListeRollmaterial
    End Function
    'Einlesen einzelner Parameter gem. Ini Datei
    Public Function INI_Eintrag_Lesen(ByVal Dateiname As String, ByVal Schluessel1 As String, ByVal Schluessel2 As String)

        Dim Erg As String
        Dim Schlüssel As String
        Dim ret As Integer
        Erg = ""
        Schlüssel = New String(" ", 1024)
        ret = 0
        ret = GetPrivateProfileString(Schluessel1, Schluessel2, Nothing, Schlüssel, Schlüssel.Length, Dateiname)
        ' A missing key gives ret = 0 and returns an empty string rather than Nothing.
        Erg = Left(Schlüssel, ret)
        Return Erg

    End Function
End Class
