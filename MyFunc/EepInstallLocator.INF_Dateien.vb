Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data

Partial Public Class EepInstallLocator

#Region "INF-Dateien"
    ''' <summary>
    ''' Returns a flat list: an optional "CDIn"/"CDOut" marker, the header key, its first two
    ''' "_"-separated parts, the header's localized name, then the child names in order, ending with
    ''' the child prefix itself. With a header "[Abc_1_00]" the prefix is "Abc_1_" and the sections
    ''' probed are "Abc_1_01", "Abc_1_02" and so on. If the file does not exist, only the marker, if
    ''' any, is returned.
    ''' </summary>
    Public Function INF_Lesen_Komplett(ByVal Suchpfad As String, ByVal Sprache As String) As List(Of String)
        Dim P As Integer
        Dim Rückgabewert As List(Of String) = New List(Of String)
        Dim Dummy As String
        ' Fixed 1024-character buffer for the profile API. LenRet receives the number of
        ' characters copied, and Left(ResultINI, LenRet) cuts off the padding, giving "" when a
        ' key is missing.
        Dim ResultINI As New String(" ", 1024)
        Dim LenRet As Integer = 0
        Dummy = ""
        Dim Key_iNr As String = ""

        ' The marker is added first, so callers find it at index 0 ahead of the header data.
        If Suchpfad.EndsWith("CDIn") = True Then Rückgabewert.Add("CDIn")
        If Suchpfad.EndsWith("CDOut") = True Then Rückgabewert.Add("CDOut")

        If IO.File.Exists(Suchpfad) Then
            Dim StrRead As String
            Dim SR As StreamReader
            Dim I As Integer
            StrRead = ""
            SR = New StreamReader(Suchpfad)

            ' The first line must be the bracketed header section. Only this line is read
            ' directly; every other value comes through the profile API.
            Key_iNr = Replace(SR.ReadLine, "[", "")
            Key_iNr = Replace(Key_iNr, "]", "")
            Dim Key_Arr() As String = Split(Key_iNr, "_")

            SR.Close()
            SR.Dispose()

            Rückgabewert.Add(Key_iNr)
            ' The header must contain at least one "_", or Key_Arr(1) is out of range.
            Rückgabewert.Add(Key_Arr(0))
            Rückgabewert.Add(Key_Arr(1))

            If Sprache = "de-DE" Then
                LenRet = GetPrivateProfileString(Key_iNr, "Name_GER", Nothing, ResultINI, ResultINI.Length, Suchpfad)
            Else
                LenRet = GetPrivateProfileString(Key_iNr, "Name_ENG", Nothing, ResultINI, ResultINI.Length, Suchpfad)
            End If

            Rückgabewert.Add(Left(ResultINI, LenRet))

            I = Key_iNr.Length

            ' Creator files number their sections with three digits, so three characters are cut
            ' instead of two. For example "Abc_000" gives "Abc_", and the children are "Abc_001",
            ' "Abc_002" and so on.
            If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") Then
                Key_iNr = Left(Key_iNr, I - 3)
            Else
                Key_iNr = Left(Key_iNr, I - 2)
            End If

            ' Stops at the first missing or empty name, so a gap hides all later sections. The
            ' prefix is added as an end marker only when such a gap ends the loop.
            For P = 1 To 3000
                If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") = True Then
                    Dummy = Format(P, "000")
                Else
                    Dummy = Format(P, "00")
                End If
                StrRead = Key_iNr & Dummy

                If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") = True Then
                    LenRet = GetPrivateProfileString(StrRead, "Name", Nothing, ResultINI, ResultINI.Length, Suchpfad)
                Else
                    If Sprache = "de-DE" Then
                        LenRet = GetPrivateProfileString(StrRead, "Name_GER", Nothing, ResultINI, ResultINI.Length, Suchpfad)
                    Else
                        LenRet = GetPrivateProfileString(StrRead, "Name_ENG", Nothing, ResultINI, ResultINI.Length, Suchpfad)
                    End If
                End If

                If LenRet > 0 Then
                    Rückgabewert.Add(Left(ResultINI, LenRet))
                Else
                    Rückgabewert.Add(Key_iNr)
                    Exit For
                End If
            Next

        End If
        Return Rückgabewert
    End Function
    ''' <summary>
    ''' With Header = True, returns the header key split at its last "_". Otherwise it reads one
    ''' entry from section Key_Name plus the two-digit Schluessel_Nr.
    ''' </summary>
    Public Function INF_Lesen_Einzelnen_Wert(ByVal Suchpfad As String, ByVal Schluessel_Nr As Integer, ByVal Key_Name As String, ByVal Eintrag_Name As String, ByVal Header As Boolean) As List(Of String)
        Dim Dummy As String
        Dim Rückgabewert As List(Of String) = New List(Of String)
        Dim Temp_TXT() As String
        '----------------------------------------
        Dim ResultINI_Key_Name As New String(" ", 1024)
        Dim LenRet As Integer = 0

        Dummy = ""
        Dim Key_iNr As String = ""

        'True: Übergabe des Strings [Configuration_X_XX_XX]
        'False: Übergabe des einzelnen Eintrages

        If IO.File.Exists(Suchpfad) Then

            If Header = True Then

                Dim StrRead As String
                Dim SR As StreamReader
                StrRead = ""
                SR = New StreamReader(Suchpfad)

                Key_iNr = Replace(SR.ReadLine, "[", "")
                Key_iNr = Replace(Key_iNr, "]", "")
                Dim Key_Arr() As String = Split(Key_iNr, "_")

                SR.Close()
                SR.Dispose()

                ' For "Abc_1_00", InStrRev gives 6, so the list becomes "Abc_1_00", "Abc_1_",
                ' "00". With no "_", the position is 0, giving "" and the whole key.
                Dim Edit_Rest As Integer = InStrRev(Key_iNr, "_")
                Dim Key_Ebene_Neu As String = Left(Key_iNr, Edit_Rest)
                Dim Key_Rest As String = Mid(Key_iNr, Edit_Rest + 1)

                Rückgabewert.Add(Key_iNr)
                Rückgabewert.Add(Key_Ebene_Neu)
                Rückgabewert.Add(Key_Rest)

                Return Rückgabewert

            Else
                ' Numbers above 99 produce three digits, for example 100 becomes "100".
                Dummy = Format(Schluessel_Nr, "00")

                ' Any entry whose name contains "ScanPath" is read as the numbered series
                ' ScanPath1..30. All other entries are read as a single comma-separated value.
                If Eintrag_Name.Contains("ScanPath") = False Then

                    LenRet = GetPrivateProfileString(Key_Name & Dummy, Eintrag_Name, Nothing, ResultINI_Key_Name, ResultINI_Key_Name.Length, Suchpfad)
                    ' A missing entry gives LenRet 0. Split of "" yields one empty element, so the
                    ' list then holds a single "".
                    Temp_TXT = Split(Left(ResultINI_Key_Name, LenRet), ",")

                    For Each Abc As String In Temp_TXT
                        Rückgabewert.Add(Abc)
                    Next
                Else

                    ' Unlike the readers above, this loop does not stop at a gap. It skips missing
                    ' numbers and checks all 30.
                    For I As Integer = 1 To 30
                        LenRet = GetPrivateProfileString(Key_Name & Dummy, Eintrag_Name & I, Nothing, ResultINI_Key_Name, ResultINI_Key_Name.Length, Suchpfad)
                        If LenRet > 0 Then
                            Rückgabewert.Add(Left(ResultINI_Key_Name, LenRet))
                        End If
                    Next
                End If
            End If
        End If
        Return Rückgabewert
    End Function
    ''' <summary>
    ''' Input that is not valid Base64 throws from Convert.FromBase64String.
    ''' </summary>
    Public Function FromBase64(ByVal sText As String) As String
        'decoding from base64 to text
        Dim decbuff() As Byte
        decbuff = System.Convert.FromBase64String(sText)
        ' The bytes are read with Encoding.Default, so the text depends on the platform's default
        ' encoding.
        Return System.Text.Encoding.Default.GetString(decbuff)
    End Function
    ''' <summary>
    ''' For each DB_KAT row whose name or path contains either tested character, it reloads the
    ''' display name from the model's .ini file. For "_HD(GK3)" rows it also rewrites sbPfad and
    ''' sPath first.
    ''' </summary>
    Public Sub UmlauteUmbenennen(ByVal Categories As String, ByVal ResourcenPfad As String)
        Dim DB_Pfad As String = Categories & "/Models.db"
        Dim SQL_Categories As New SQLite.SQLiteConnection
        Dim SQL_Command As New SQLite.SQLiteCommand

        ' The connection string includes the provider's useutf16encoding option.
        SQL_Categories.ConnectionString = "Data Source=" & DB_Pfad & ";useutf16encoding = True"

        SQL_Categories.Open()
        SQL_Command = SQL_Categories.CreateCommand()

        SQL_Command.CommandText = "SELECT sName, sPath FROM DB_KAT "

        ' All rows are buffered as "name--##--path" and the reader is closed before the loop. The
        ' UPDATE statements below therefore reuse the same command without an open reader.
        Dim SQL_Reader As SQLite.SQLiteDataReader = SQL_Command.ExecuteReader()
        Dim SQL_Kategorie As New List(Of String)
        While SQL_Reader.Read()
            SQL_Kategorie.Add(SQL_Reader.Item(0).ToString() & "--##--" & SQL_Reader.Item(1).ToString())
        End While
        SQL_Reader.Close()

        For Each Element As String In SQL_Kategorie

            ' The test runs on the joined string, so a match in either the name or the path
            ' selects the row.
            If Element.Contains("�") = True Or Element.Contains("°") = True Then

                Dim Temp() As String = Split(Element, "--##--")
                Dim DateiPfad As String = Nothing
                Dim Dateiname As String = ""
                Dim Original As String = ""
                ' This is the key for the final name update. It stays the original path unless the
                ' HD branch below replaces it with the corrected one.
                Dim GespeicherterPfad As String = Temp(1)

                'Die H(GK3)-Verzeichnisse kommen zueinander -----------------------------------
                If Temp(0).Contains("_HD(GK3)") Then
                    ' sbPfad receives the uppercased original path with ".3DM" changed to ".INI".
                    ' For example "\x\Lok.3dm" becomes "\X\LOK.INI".
                    Original = Temp(1)
                    Dateiname = Replace(UCase(Temp(1)), ".3DM", ".INI")
                    Temp(1) = Replace(Temp(1), "�", "ü")
                    GespeicherterPfad = Temp(1)

                    ' If files exist in both the resource folder and the ".unp" variant, the
                    ' ".unp" result wins because it is assigned last.
                    If System.IO.File.Exists(ResourcenPfad & Temp(1)) = True Then DateiPfad = IniModellLesen(ResourcenPfad & Temp(1))
                    If System.IO.File.Exists(ResourcenPfad & ".unp" & Temp(1)) = True Then DateiPfad = IniModellLesen(ResourcenPfad & ".unp" & Temp(1))

                    ' Paths are compared exactly: "_" and "%" are common in them.
                    SQL_Command.CommandText = "UPDATE DB_KAT SET sbPfad = @Neu WHERE sPath = @Alt"
                    SQL_Command.Parameters.Clear()
                    SQL_Command.Parameters.AddWithValue("@Neu", Dateiname)
                    SQL_Command.Parameters.AddWithValue("@Alt", Original)
                    SQL_Command.ExecuteNonQuery()

                    SQL_Command.CommandText = "UPDATE DB_KAT SET sPath = @Neu WHERE sPath = @Alt"
                    SQL_Command.Parameters.Clear()
                    SQL_Command.Parameters.AddWithValue("@Neu", Temp(1))
                    SQL_Command.Parameters.AddWithValue("@Alt", Original)
                    SQL_Command.ExecuteNonQuery()

                    ' This restores the uncorrected path for the lookup below; its WHERE uses the
                    ' corrected sPath stored above. A name found under the corrected path above is
                    ' kept when no file exists under the original path.
                    Temp(1) = Original
                End If


                ' For HD rows this runs again with the original path. A result is overwritten only
                ' when a file is found here.
                If System.IO.File.Exists(ResourcenPfad & Temp(1)) = True Then DateiPfad = IniModellLesen(ResourcenPfad & Temp(1))
                If System.IO.File.Exists(ResourcenPfad & ".unp" & Temp(1)) = True Then DateiPfad = IniModellLesen(ResourcenPfad & ".unp" & Temp(1))

                ' Comparing a string with Nothing treats Nothing as "". An empty Name_Ger value
                ' therefore also skips the update.
                If DateiPfad <> Nothing Then
                    SQL_Command.CommandText = "UPDATE DB_KAT SET sName = @Neu WHERE sPath = @Alt"
                    SQL_Command.Parameters.Clear()
                    SQL_Command.Parameters.AddWithValue("@Neu", DateiPfad)
                    SQL_Command.Parameters.AddWithValue("@Alt", GespeicherterPfad)
                    SQL_Command.ExecuteNonQuery()
                End If
            End If
        Next

        SQL_Categories.Close()
        SQL_Command.Dispose()
        SQL_Categories.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the FileInfo Name_Ger value of the .ini file that belongs to a model path, or ""
    ''' when the file or key is missing.
    ''' </summary>
    Private Function IniModellLesen(ByVal Pfad As String) As String
        Dim ResultINI_Info0000 As String = ""
        Dim ResultINI As New String(" ", 1024)
        Dim LenRet As Integer = 0

        ' The whole path is uppercased before ".3DM" is replaced, so the extension matches in any
        ' case.
        Pfad = Replace(UCase(Pfad), ".3DM", ".INI")

        LenRet = GetPrivateProfileString("FileInfo", "Name_Ger", Nothing, ResultINI, ResultINI.Length, Pfad)
        ResultINI_Info0000 = Left(ResultINI, LenRet)

        Return ResultINI_Info0000

    End Function
    ''' <summary>
    ''' Returns the header's German name. If child section 01 has a name, it appends "-#-" and the
    ''' child prefix. For example, header "Abc_1_00" named "Foo" with section "Abc_1_01" present
    ''' gives "Foo-#-Abc_1_". The file is opened without an existence check.
    ''' </summary>
    Public Function HeaderLesen(ByVal Suchpfad As String) As String
        Dim Header_Daten(30) As String
        Dim Inhalt As String = ""
        Dim Name As String
        Dim Name_komplett As String
        Dim SR As StreamReader
        Dim Temp2 As String = "-#-"
        Dim LenString As Integer
        Dim Temp As String
        Dim Key_iNr As String
        Dim I As Integer

        Temp = ""
        SR = New StreamReader(Suchpfad)

        Key_iNr = Replace(SR.ReadLine, "[", "")
        Key_iNr = Replace(Key_iNr, "]", "")

        SR.Close()
        SR.Dispose()

        Dim ResultINI_Info0000 As New String(" ", 1024)
        Dim LenRet As Integer = 0
        LenRet = GetPrivateProfileString(Key_iNr, "Name_GER", Nothing, ResultINI_Info0000, ResultINI_Info0000.Length, Suchpfad)

        Name = Left(ResultINI_Info0000, LenRet)

        LenString = Key_iNr.Length
        Key_iNr = Left(Key_iNr, LenString - 2)

        ' Thirty children are read, but only Header_Daten(0) decides the result below.
        For I = 1 To 30
            Name_komplett = Format(I, "00")
            Temp = Key_iNr & Name_komplett

            LenRet = GetPrivateProfileString(Temp, "Name_Ger", Nothing, ResultINI_Info0000, ResultINI_Info0000.Length, Suchpfad)

            Header_Daten(I - 1) = Left(ResultINI_Info0000, LenRet)
        Next

        If Header_Daten(0) <> "" Then
            Inhalt = Name & Temp2 & Key_iNr
        Else
            Inhalt = Name
        End If

        Return Inhalt

    End Function
    ''' <summary>
    ''' Renames either the header entry (IniEbene 1) or every child whose localized name equals
    ''' AlterWert (IniEbene 2). It returns the last child section renamed, or "" otherwise. New
    ''' values are written in double quotes, and the profile API drops surrounding quotes when
    ''' reading, so the comparison uses the bare text.
    ''' </summary>
    Public Function INF_Eintrag_Aendern(ByVal INF_DateiPfad As String, ByVal INF_Datei As String, ByVal NeuerWert As String, ByVal IniEbene As Integer, ByVal AlterWert As String, ByVal Sprache As String) As String
        Dim Key_iNr As String
        Dim SR As StreamReader
        Dim I As Integer
        Dim Dummy As String
        Dim Name As String
        Dim Name_komplett As String
        Dim Result As New String(" ", 1024)
        Dim LenRet As Integer = 0
        Dim Geänderte_KeyiNr As String = ""

        SR = New StreamReader(INF_DateiPfad)

        Key_iNr = Replace(SR.ReadLine, "[", "")
        Key_iNr = Replace(Key_iNr, "]", "")

        SR.Close()
        SR.Dispose()

        I = Key_iNr.Length
        Key_iNr = Left(Key_iNr, I - 2)

        ' Level 1 always writes to the child prefix plus "00". For "Abc_1_00" that is the header
        ' section itself.
        If IniEbene = 1 Then

            Name_komplett = Format(0, "00")
            Dummy = Key_iNr & Name_komplett

            If Sprache = "de-DE" Then
                WritePrivateProfileString(Dummy, "Name_GER", Chr(34) & NeuerWert & Chr(34), INF_DateiPfad)
            Else
                WritePrivateProfileString(Dummy, "Name_ENG", Chr(34) & NeuerWert & Chr(34), INF_DateiPfad)
            End If

        End If

        ' Sections 100 to 300 get three-digit suffixes from Format(I, "00"). The loop keeps going
        ' after a match, so duplicate names are all renamed.
        If IniEbene = 2 Then

            For I = 1 To 300
                Name_komplett = Format(I, "00")
                Dummy = Key_iNr & Name_komplett

                If Sprache = "de-DE" Then
                    LenRet = GetPrivateProfileString(Dummy, "Name_GER", Nothing, Result, Result.Length, INF_DateiPfad)
                Else
                    LenRet = GetPrivateProfileString(Dummy, "Name_ENG", Nothing, Result, Result.Length, INF_DateiPfad)
                End If
                Name = Left(Result, LenRet)

                If Name = AlterWert Then
                    If Sprache = "de-DE" Then
                        WritePrivateProfileString(Dummy, "Name_GER", Chr(34) & NeuerWert & Chr(34), INF_DateiPfad)
                    Else
                        WritePrivateProfileString(Dummy, "Name_ENG", Chr(34) & NeuerWert & Chr(34), INF_DateiPfad)
                    End If
                    Geänderte_KeyiNr = Dummy
                End If
            Next
        End If

        Return Geänderte_KeyiNr

    End Function
    Public Sub HeaderSchreiben(ByVal INF_Datei As String, ByVal INF_DateiPfad As String, ByVal HauptKategorie As String)

        ' For "Abc.inf" the section is "Abc_00". Replace is case-sensitive, so "Abc.INF" would
        ' give "Abc.INF_00".
        Dim Key As String = Replace(INF_Datei, ".inf", "") & "_00"

        WritePrivateProfileString(Key, "Name_ENG", Chr(34) & HauptKategorie & Chr(34), INF_DateiPfad)
        WritePrivateProfileString(Key, "Name_GER", Chr(34) & HauptKategorie & Chr(34), INF_DateiPfad)
        WritePrivateProfileString(Key, "Name_FRA", Chr(34) & HauptKategorie & Chr(34), INF_DateiPfad)
        WritePrivateProfileString(Key, "Name_POL", Chr(34) & HauptKategorie & Chr(34), INF_DateiPfad)
        ' The same main-category text is written in all four languages so every language has a
        ' value.
        WritePrivateProfileString(Key, "Icon", 3, INF_DateiPfad)

    End Sub
    '----------------------------------------------------------------------------------------------
    Public Sub INI_Schreiben(ByVal INI_Datei As String, ByVal INF_Datei As String, ByVal INI_DateiPfad As String)

        ' Appends INF_Datei to the TreeOrder list of the .ini file, one slot after the highest
        ' filled FileNN key.
        Dim Eintrag As String
        Dim Result As New String(" ", 1024)
        Dim RetLen As Integer = 0
        Dim Pos As Integer = -1
        Dim Dummy As String
        Dim Key_Name As String
        Dim I As Integer = 0

        ' Pos ends as the highest non-empty index, not the first free one. With File00 to File04
        ' filled the new key is File05. With none filled, Pos stays -1 and File00 is written.
        For I = 0 To 300
            Dummy = Format(I, "00")
            Key_Name = "File" & Dummy
            RetLen = GetPrivateProfileString("TreeOrder", Key_Name, Nothing, Result, Result.Length, INI_DateiPfad)

            Eintrag = Left(Result, RetLen)
            If Eintrag <> "" Then Pos = CInt(Dummy)
        Next

        WritePrivateProfileString("TreeOrder", "File" & Format(Pos + 1, "00"), Chr(34) & INF_Datei & Chr(34), INI_DateiPfad)

    End Sub
    ''' <summary>
    ''' Creates the first child section among 01 to 30 that has no German name. It fills in names,
    ''' FilterSection, the non-empty scan paths and Types, and returns the section name. If all 30
    ''' are taken it writes nothing and returns "". With no As clause, the function returns the
    ''' string as Object.
    ''' </summary>
    Public Function EintragSchreibenNeu(ByVal INF_DateiPfad As String, ByVal INF_Datei As String, ByVal UnterKategorie As String, ByVal ScanPath1 As String, ByVal ScanPath2 As String, ByVal ScanPath3 As String, ByVal ScanPath4 As String, ByVal ScanPath5 As String, ByVal ScanPath6 As String)

        Dim Key_iNr As String
        Dim SR As StreamReader
        Dim I As Integer
        Dim Dummy As String
        Dim Name_komplett As String
        Dim Result As New String(" ", 1024)
        Dim LenRet As Integer = 0
        Dim Name As String
        Dim KeyName As String = ""

        SR = New StreamReader(INF_DateiPfad)

        Key_iNr = Replace(SR.ReadLine, "[", "")
        Key_iNr = Replace(Key_iNr, "]", "")

        SR.Close()
        SR.Dispose()

        I = Key_iNr.Length
        Key_iNr = Left(Key_iNr, I - 2)

        For I = 1 To 30
            Name_komplett = Format(I, "00")
            Dummy = Key_iNr & Name_komplett

            LenRet = GetPrivateProfileString(Dummy, "Name_GER", Nothing, Result, Result.Length, INF_DateiPfad)
            Name = Left(Result, LenRet)

            ' Only the German name marks a slot as used. A section that has other keys but no
            ' Name_GER is treated as free and overwritten.
            If Name = "" Then
                'Teilnamen eintragen

                WritePrivateProfileString(Dummy, "Name_ENG", Chr(34) & UnterKategorie & Chr(34), INF_DateiPfad)
                WritePrivateProfileString(Dummy, "Name_GER", Chr(34) & UnterKategorie & Chr(34), INF_DateiPfad)
                WritePrivateProfileString(Dummy, "Name_FRA", Chr(34) & UnterKategorie & Chr(34), INF_DateiPfad)
                WritePrivateProfileString(Dummy, "Name_POL", Chr(34) & UnterKategorie & Chr(34), INF_DateiPfad)
                ' FilterSection points back to the section itself, for example "Abc_1_03".
                WritePrivateProfileString(Dummy, "FilterSection", Chr(34) & Dummy & Chr(34), INF_DateiPfad)

                KeyName = Dummy

                If ScanPath1 <> "" Then WritePrivateProfileString(Dummy, "ScanPath1", Chr(34) & ScanPath1 & Chr(34), INF_DateiPfad)
                If ScanPath2 <> "" Then WritePrivateProfileString(Dummy, "ScanPath2", Chr(34) & ScanPath2 & Chr(34), INF_DateiPfad)
                If ScanPath3 <> "" Then WritePrivateProfileString(Dummy, "ScanPath3", Chr(34) & ScanPath3 & Chr(34), INF_DateiPfad)
                If ScanPath4 <> "" Then WritePrivateProfileString(Dummy, "ScanPath4", Chr(34) & ScanPath4 & Chr(34), INF_DateiPfad)
                If ScanPath5 <> "" Then WritePrivateProfileString(Dummy, "ScanPath5", Chr(34) & ScanPath5 & Chr(34), INF_DateiPfad)
                If ScanPath6 <> "" Then WritePrivateProfileString(Dummy, "ScanPath6", Chr(34) & ScanPath6 & Chr(34), INF_DateiPfad)
                WritePrivateProfileString(Dummy, "Types", 24, INF_DateiPfad)

                Exit For
            End If
        Next

        Return KeyName

    End Function
    ''' <summary>
    ''' Adds up the Asc codes of all characters and returns the total as text. For example "AB"
    ''' gives 65 + 66 = "131" and "" gives "0".
    ''' </summary>
    Public Function GetAsci(ByVal Test As String) As String
        Dim Summe As Integer = 0

        For I As Integer = 1 To Len(Test)
            Summe += Asc(Mid(Test, I, 1))
        Next

        Return Summe

    End Function

#End Region

#Region "Neues Speicherformat"

    ''' <summary>
    ''' Collects every section whose line starts with "[Cate". For each one it adds a level value
    ''' taken from the name's trailing digits, followed by that section's File0001, File0002… values
    ''' up to the first missing one. Levels and file entries alternate in one flat list.
    ''' </summary>
    Public Function INI_Neue_Modelle_Lesen(ByVal Suchpfad As String) As List(Of String)

        Dim Header_Daten(3000) As String
        Dim Name As String
        Dim SR As StreamReader
        Dim I As Integer
        Dim Temp As String
        Dim Stream As String
        Dim LenRet As Integer = 0
        Dim Rückgabewert As List(Of String) = New List(Of String)
        Dim RT_Categories As New List(Of String)
        Dim Key_Ebene As String
        Dim N1 As String
        Dim N2 As String

        If System.IO.File.Exists(Suchpfad) = True Then
            Temp = ""
            SR = New StreamReader(Suchpfad)
            'Alle [Category-Einträgen finden...()

            While SR.Peek >= 0
                Stream = SR.ReadLine

                If Stream.StartsWith("[Cate") = True Then
                    Stream = Stream.Replace("[", "")
                    Stream = Stream.Replace("]", "")
                    RT_Categories.Add(Stream)
                End If
            End While
            SR.Close()

            For Each Element As String In RT_Categories

                Key_Ebene = Nothing

                N1 = Nothing
                N2 = Nothing
                ' For "Category12" the last two characters give "12". For "Cat_3", "_" is not
                ' numeric, so only "3" is used. A name with no trailing digit adds Nothing.
                If IsNumeric(Mid(Element, Element.Length, 1)) = True Then N1 = Mid(Element, Element.Length, 1)
                If IsNumeric(Mid(Element, Element.Length - 1, 1)) = True Then
                    N2 = Mid(Element, Element.Length - 1, 1)
                Else
                    N2 = Nothing
                End If

                If N2 = Nothing Then
                    Key_Ebene = N1
                Else
                    Key_Ebene = N2 & N1
                End If

                Rückgabewert.Add(Key_Ebene)

                Dim Wert As New String(" ", 1024)
                LenRet = 0
                Name = ""

                ' Keys use four digits ("File0001"), and a gap ends the section.
                For I = 1 To 3000

                    Name = Format(I, "0000")

                    LenRet = GetPrivateProfileString(Element, "File" & Name, Nothing, Wert, Wert.Length, Suchpfad)

                    If LenRet > 0 Then
                        Rückgabewert.Add(Left(Wert, LenRet))
                    Else
                        Exit For
                    End If
                Next

            Next
            '-------------------------------------------------------------------------------------------
        End If
        Return Rückgabewert

    End Function
    ''' <summary>
    ''' Returns ten FileInfo values in fixed order: Name_GER, Description_GER, PdfDoc_GER, Country,
    ''' Creator_Model, Creator_Original, Generation, Deployment_Start, Deployment_End, Icon. Callers
    ''' index by position, so both branches must keep this order.
    ''' </summary>
    Public Function INI_Modell_Lesen(ByVal Pfad As String) As List(Of String)

        Dim ResultINI As New String(" ", 1024)
        Dim LenRet As Integer = 0
        Dim Result As New List(Of String)

        Pfad = Replace(UCase(Pfad), ".3DM", ".INI")
        '-------------------------------------------------------------------------------------------
        If IO.File.Exists(Pfad) = True Then
            ' Missing keys still add "", so the list always has ten entries.
            LenRet = GetPrivateProfileString("FileInfo", "Name_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Description_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "PdfDoc_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Country", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Creator_Model", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Creator_Original", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Generation", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Deployment_Start", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Deployment_End", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Icon", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
        Else
            ' If the .ini file is not in the resource folder, the same file is read from the
            ' "\RESOURCEN.UNP\" folder. If it is missing there too, all ten values come back as
            ' "".
            Pfad = UCase(Pfad)
            Pfad = Replace(Pfad, "\RESOURCEN\", "\RESOURCEN.UNP\")

            LenRet = GetPrivateProfileString("FileInfo", "Name_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Description_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "PdfDoc_GER", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Country", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Creator_Model", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Creator_Original", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Generation", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Deployment_Start", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Deployment_End", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))
            LenRet = GetPrivateProfileString("FileInfo", "Icon", Nothing, ResultINI, ResultINI.Length, Pfad)
            Result.Add(Left(ResultINI, LenRet))

        End If
        Return Result

    End Function

#End Region

End Class
