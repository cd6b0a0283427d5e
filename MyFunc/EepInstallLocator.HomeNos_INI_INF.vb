' Locates installation data in the registry, probes for model files under a plain path and the
' same path with ".unp" added, and reads and edits the INI and INF files that describe model
' categories through the ANSI Windows profile-string functions. Several methods share one pattern:
' open the file with a StreamReader only to take its first line as the section header, strip the
' brackets and the trailing number, then probe numbered sibling sections. A section appended by
' INF_Eintrag_Schreiben stores its own name as FilterSection, which is how
' INF_ScanPath_Aktualisieren finds it again to rewrite its ScanPath keys. DateiVerschieben merges
' a ".unp" model and its INI into the plain location. None of the methods here uses fields, so
' calls need no particular order.
Imports Microsoft.Win32
Imports System.IO

Partial Public Class EepInstallLocator

    ''' <summary>
    ''' The String buffer is declared ByVal, so VB marshals it as a writable ANSI buffer that the
    ''' function fills in place. The return value is the number of characters copied, and each
    ''' caller cuts the value out of its 1024-space buffer with Left. A missing key with a Nothing
    ''' default yields 0 and so an empty result.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpSchlüsselName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Passing Nothing as lpString deletes the key, and Nothing as lpKeyName deletes the whole
    ''' section; EintragLoeschen and AbschnittLoeschen rely on this.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Fills a Daten_HomeNos with thirteen values read from the registry key for versions 8 to 11;
    ''' any other version returns the object with nothing set. A missing key or value makes
    ''' OpenSubKey or GetValue give Nothing, the ToString call throws, and the empty Catch keeps
    ''' whatever fields were assigned before the failure.
    ''' </summary>
    Public Function StartenHomeNos(ByVal Version As Integer)

        Dim NosHome As New Daten_HomeNos
        Dim BaseReg As RegistryKey = Nothing, _HomeNos As RegistryKey = Nothing

        ' Version 8 always reads the 32-bit view of the local-machine hive; other versions use the
        ' 64-bit view on a 64-bit system.
        If Version = 8 Then
            BaseReg = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        Else
            If System.Environment.Is64BitOperatingSystem = True Then
                BaseReg = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            Else
                BaseReg = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
            End If
        End If

        ' Version 11 replaces the hive chosen above with the current-user hive, in the view
        ' matching the system bitness.
        If Version = 11 Then
            If System.Environment.Is64BitOperatingSystem = True Then
                BaseReg = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)
            Else
                BaseReg = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry32)
            End If
        End If

        ' The same two attempts repeat for versions 9, 10 and 11, with only the version number in
        ' the key name changing.
        If Version = 8 Then
            Try

                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Trend\NOSHOME 8.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
            ' This attempt runs even after the first one succeeded, so when both keys exist its
            ' values overwrite the earlier ones field by field, as far as it gets.
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Wow6432Node\Trend\NOSHOME 8.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
        End If

        If Version = 9 Then
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Trend\NOSHOME 9.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Wow6432Node\Trend\NOSHOME 9.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
        End If

        If Version = 10 Then
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Trend\NOSHOME 10.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Wow6432Node\Trend\NOSHOME 10.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
        End If


        If Version = 11 Then
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Trend\NOSHOME 11.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
            Try
                _HomeNos = BaseReg.OpenSubKey("SOFTWARE\Wow6432Node\Trend\NOSHOME 11.00")
                NosHome.AppPath = _HomeNos.GetValue("AppPath").ToString
                NosHome.Directory = _HomeNos.GetValue("Directory").ToString
                NosHome.Init = _HomeNos.GetValue("Init").ToString
                NosHome.Modelle = _HomeNos.GetValue("Modelle").ToString
                NosHome.Parallels = _HomeNos.GetValue("Parallels").ToString
                NosHome.PathBG = _HomeNos.GetValue("PathBG").ToString
                NosHome.PathKONL = _HomeNos.GetValue("PathKONL").ToString
                NosHome.PathKONS = _HomeNos.GetValue("PathKONS").ToString
                NosHome.PathMOD2 = _HomeNos.GetValue("PathMOD2").ToString
                NosHome.PathMODL = _HomeNos.GetValue("PathMODL").ToString
                NosHome.PathMODS = _HomeNos.GetValue("PathMODS").ToString
                NosHome.PathMOVS = _HomeNos.GetValue("PathMOVS").ToString
                NosHome.PathMOVL = _HomeNos.GetValue("PathMOVL").ToString

            Catch
            End Try
        End If

        Return NosHome

    End Function

    ''' <summary>
    ''' Returns the path of Signal_unsichtbar.3dm, checking first under Pfad and then under Pfad
    ''' &amp; ".unp". When both exist the ".unp" path wins because it is assigned last; when neither
    ''' exists the result is Nothing.
    ''' </summary>
    Public Function DummyErmitteln(ByVal Pfad As String) As String
        Dim DummyPfad As String = Nothing

        If File.Exists(Pfad & "\Signale\Signale\Signal_unsichtbar.3dm") = True Then
            DummyPfad = Pfad & "\Signale\Signale\Signal_unsichtbar.3dm"
        End If
        If File.Exists(Pfad & ".unp" & "\Signale\Signale\Signal_unsichtbar.3dm") Then
            DummyPfad = Pfad & ".unp" & "\Signale\Signale\Signal_unsichtbar.3dm"
        End If

        Return DummyPfad
    End Function


    ''' <summary>
    ''' Reports whether DAMPFLOK89.3dm exists under Pfad &amp; ".unp" or under Pfad. The plain path
    ''' is only checked when the ".unp" one is absent, but either one alone gives True.
    ''' </summary>
    Public Function ResourcenEntpakt(ByVal Pfad As String) As Boolean
        Dim Ergebniss As Boolean = False

        If File.Exists(Pfad & ".unp" & "\Rollmaterial\Schiene\Lokomotiven\DAMPFLOK89.3dm") Then
            Ergebniss = True
        End If
        If Ergebniss = False Then
            If File.Exists(Pfad & "\Rollmaterial\Schiene\Lokomotiven\DAMPFLOK89.3dm") Then
                Ergebniss = True
            End If
        End If
        Return Ergebniss
    End Function

    ''' <summary>
    ''' Collects the values of keys File00 to File300 from the TreeOrder section of index.ini in
    ''' Suchpfad, in key order. Format(i, "00") pads only below 10, so keys run File00 to File99 and
    ''' then File100 to File300. A missing directory gives an empty list.
    ''' </summary>
    Public Function INI_Einlesen(ByVal Suchpfad As String, ByVal Index1 As Integer, ByVal Version As Integer) As List(Of String)

        Dim List_Zurück As New List(Of String)
        Dim R As String, Laenge As Integer
        ' One buffer is reused for every lookup; Left with the returned length ignores leftovers
        ' from a longer earlier value.
        Dim Speicher As String = New String(" "c, 1024)
        Dim Inhalt As String, Rtn As Integer
        Rtn = 0
        Inhalt = ""
        If My.Computer.FileSystem.DirectoryExists(Suchpfad) Then
            Inhalt = Suchpfad & "\index.ini"
            ' All 301 lookups run whatever the file holds, so gaps in the numbering are skipped
            ' rather than ending the scan.
            For i As Integer = 0 To 300
                R = Format(i, "00")
                Rtn = GetPrivateProfileString("TreeOrder", "File" & R, Nothing, Speicher, Speicher.Length, Inhalt)
                Laenge = Rtn
                Dim Vergleich As String = UCase(Left(Speicher, Laenge))
                ' Missing keys give an empty string and are skipped, as are EMPTYLINE.INF and
                ' SOURCES.INF, compared case-insensitively through UCase; the value added keeps
                ' its original case.
                If Vergleich <> "EMPTYLINE.INF" And Vergleich <> "SOURCES.INF" And Vergleich <> "" Then
                    List_Zurück.Add(Left(Speicher, Laenge))
                End If
            Next
            ' The index.ini path itself is appended as the final element, so the last entry is the
            ' INI path rather than a TreeOrder value.
            List_Zurück.Add(Inhalt)
        End If
        Return List_Zurück
    End Function

    ''' <summary>
    ''' Deletes one key by passing Nothing as its value.
    ''' </summary>
    Public Sub EintragLoeschen(ByVal sSection As String, ByVal sKeyName As String, ByVal sIniFile As String)
        WritePrivateProfileString(sSection, sKeyName, Nothing, sIniFile)
    End Sub


    ''' <summary>
    ''' Deletes the whole section, keys included, by passing Nothing as the key name.
    ''' </summary>
    Public Sub AbschnittLoeschen(ByVal sSection As String, ByVal sIniFile As String)
        WritePrivateProfileString(sSection, Nothing, Nothing, sIniFile)
    End Sub


    ''' <summary>
    ''' Reads six FileInfo values from the .INI beside a .3DM model and returns them joined with
    ''' "-##-", followed by the INI path as a seventh field. Missing keys give empty fields, so the
    ''' field count stays at seven.
    ''' </summary>
    Public Function IniModellLesen_Beschreibung(ByVal Pfad As String) As String
        Dim Rtn As Integer
        Dim Speicher As String = New String(" "c, 1024)
        Dim Inhalt As String = ""
        Dim Trennzeichen As String

        Trennzeichen = "-##-"
        Dim x(5) As String


        Rtn = 0

        ' The whole path is uppercased before the extension swap, so "C:\Models\Lok.3dm" becomes
        ' "C:\MODELS\LOK.INI", and that uppercase path is what the API opens and what ends the
        ' returned string.
        Pfad = Replace(UCase(Pfad), ".3DM", ".INI")

        Rtn = GetPrivateProfileString("FileInfo", "Name_GER", Nothing, Speicher, Speicher.Length, Pfad)
        x(0) = Left(Speicher, Rtn)

        Rtn = GetPrivateProfileString("FileInfo", "Description_GER", Nothing, Speicher, Speicher.Length, Pfad)
        x(1) = Left(Speicher, Rtn)

        Rtn = GetPrivateProfileString("FileInfo", "PdfDoc_GER", Nothing, Speicher, Speicher.Length, Pfad)
        x(2) = Left(Speicher, Rtn)

        Rtn = GetPrivateProfileString("FileInfo", "Creator_Model", Nothing, Speicher, Speicher.Length, Pfad)
        x(3) = Left(Speicher, Rtn)

        Rtn = GetPrivateProfileString("FileInfo", "Deployment_Start", Nothing, Speicher, Speicher.Length, Pfad)
        x(4) = Left(Speicher, Rtn)

        Rtn = GetPrivateProfileString("FileInfo", "Deployment_End", Nothing, Speicher, Speicher.Length, Pfad)
        x(5) = Left(Speicher, Rtn)


        ' Example: with only Name_GER "Lok" and Creator_Model "X" set, the result is
        ' "Lok-##--##--##-X-##--##--##-C:\MODELS\LOK.INI"; split on "-##-", indexes 0 to 5 follow
        ' the reads above and 6 is the path.
        Return x(0) & Trennzeichen & x(1) & Trennzeichen & x(2) & Trennzeichen & x(3) & Trennzeichen & x(4) & Trennzeichen & x(5) & Trennzeichen & Pfad
    End Function

    ''' <summary>
    ''' Writes one key into section Key_Name of the file at SuchPfad; WritePrivateProfileString
    ''' creates the section and key if they are missing and replaces an existing value.
    ''' </summary>
    Public Sub INF_Schreiben_Einzeln_Wert(ByVal SuchPfad As String, ByVal Key_Name As String, ByVal Eintrag_Name As String, ByVal Eintrag_Wert As String, ByVal Zahl As Boolean)
        Dim Datenstring As String = "", _String As String
        'Wenn _ZahlBool "Wahr" ist in der Inf-Datei  wird Eintrag_Wert bei Keine INF Datei als Zahl geschrieben ohne Anführungszeicehn drumheiüm
        If Zahl = True Then
            WritePrivateProfileString(Key_Name, Eintrag_Name, Eintrag_Wert, SuchPfad)
            'sonst als String mit Anführungszeichen drumherum
        Else
            _String = Chr(34) & Eintrag_Wert & Chr(34)
            WritePrivateProfileString(Key_Name, Eintrag_Name, _String, SuchPfad)
        End If
    End Sub
    ''' <summary>
    ''' Appends a new numbered category section to the INF and returns its name, or an empty string
    ''' when every number from 01 to 3000 is taken. The base name comes from the first line:
    ''' "[Signale00]" becomes "Signale00" and then "Signale" after dropping two characters, so the
    ''' first line must be a bracketed header ending in a two-character number.
    ''' </summary>
    Public Function INF_Eintrag_Schreiben(ByVal INF_Datei_Pfad As String, ByVal INF_Datei As String, ByVal UnterKategorie As String, _TypeWert As String)
        Dim sr As New StreamReader(INF_Datei_Pfad)
        Dim KeyNameNEU As String, Laenge As Integer, Rtn As Integer
        Dim Key_Name As String = Replace(sr.ReadLine(), "[", "") 'First Line
        Key_Name = Replace(Key_Name, "]", "")
        ' A header shorter than two characters after bracket removal makes the length negative,
        ' and Left throws.
        Key_Name = Left(Key_Name, Key_Name.Length - 2)
        sr.Close()
        sr.Dispose()

        Dim Ergebniss As String = "", KeyName As String, Speicher As String = New String(" "c, 1024)
        Rtn = 0

        ' The first section without a non-empty Name_GER is taken, so a gap in the numbering is
        ' filled before the end of the list; numbers run 01 to 99 and then 100 upward without
        ' padding.
        For f As Integer = 1 To 3000
            KeyNameNEU = Format(f, "00")
            KeyName = Key_Name & KeyNameNEU
            Rtn = GetPrivateProfileString(KeyName, "Name_GER", Nothing, Speicher, Speicher.Length, INF_Datei_Pfad)
            Laenge = Rtn
            Dim _String As String = Left(Speicher, Laenge)
            ' The same UnterKategorie text goes into all four language name keys, each wrapped in
            ' double quotes.
            If _String = "" Then
                WritePrivateProfileString(KeyName, "Name_ENG", Chr(34) & UnterKategorie & Chr(34), INF_Datei_Pfad)
                WritePrivateProfileString(KeyName, "Name_GER", Chr(34) & UnterKategorie & Chr(34), INF_Datei_Pfad)
                WritePrivateProfileString(KeyName, "Name_FRA", Chr(34) & UnterKategorie & Chr(34), INF_Datei_Pfad)
                WritePrivateProfileString(KeyName, "Name_POL", Chr(34) & UnterKategorie & Chr(34), INF_Datei_Pfad)
                ' FilterSection holds the section's own name, which INF_ScanPath_Aktualisieren
                ' later matches to find this section again.
                WritePrivateProfileString(KeyName, "FilterSection", Chr(34) & KeyName & Chr(34), INF_Datei_Pfad)
                ' Types is written without quotes and only when a value was given.
                If _TypeWert <> "" Then
                    WritePrivateProfileString(KeyName, "Types", _TypeWert, INF_Datei_Pfad)
                End If
                Ergebniss = KeyName
                Exit For
            End If
        Next
        Return Ergebniss
    End Function
    ''' <summary>
    ''' Reports whether any running process name starts with the three-letter prefix in the code
    ''' followed by Version, e.g. the prefix &amp; "13" for Version 13. On a 64-bit system the name
    ''' must also contain "x64"; on a 32-bit system that part is not checked. The loop does not stop
    ''' at the first match, and a True result is never reset.
    ''' </summary>
    Public Function EEP_Check(ByVal Version As Integer) As Boolean
        Dim proc As Process()
        Dim Ergebniss As Boolean = False
        proc = Process.GetProcesses
        ' A process that ended after GetProcesses has no name under Mono and is skipped.
        For Each p As Process In proc
            Try
                If Not System.Environment.Is64BitOperatingSystem = True Then
                    If p.ProcessName.StartsWith("EEP") = True Then
                        If p.ProcessName.StartsWith("EEP" & Version) = True Then
                            Ergebniss = True
                        End If
                    End If
                End If
                ' The two bitness tests exclude each other, so exactly one block runs for each
                ' process.
                If System.Environment.Is64BitOperatingSystem = True Then
                    If p.ProcessName.StartsWith("EEP") = True And p.ProcessName.Contains("x64") Then
                        If p.ProcessName.StartsWith("EEP" & Version) = True Then
                            Ergebniss = True
                        End If
                    End If
                End If
            Catch ex As InvalidOperationException
            End Try
        Next p

        Return Ergebniss
    End Function
    ''' <summary>
    ''' Finds the numbered section whose FilterSection value equals FilterSection and rewrites its
    ''' ScanPath keys from Liste. The base name is the first-line header minus its last two
    ''' characters, as in INF_Eintrag_Schreiben, but here only the numbers 00 to 99 are searched.
    ''' </summary>
    Public Sub INF_ScanPath_Aktualisieren(ByVal INF_Datei_Pfad As String, ByVal Liste As List(Of String), ByVal FilterSection As String)

        Dim Speicher As String = New String(" "c, 1024), Zähler As Integer = 0
        Dim sr As New StreamReader(INF_Datei_Pfad)
        Dim Key_Name As String = Replace(sr.ReadLine(), "[", "")
        Key_Name = Replace(Key_Name, "]", "")
        sr.Close()
        sr.Dispose()

        Dim Laenge As Integer = Key_Name.Length
        Key_Name = Left(Key_Name, Laenge - 2)
        Dim KeyNeu As String = ""
        Dim KeyName As String = ""
        Dim KeyNameNeu As String
        ' After the loop KeyNeu holds the last value read, so the check below tells a match apart
        ' from running out of sections.
        For f As Integer = 0 To 99
            KeyNameNeu = Format(f, "00")
            KeyName = Key_Name & KeyNameNeu
            Zähler = GetPrivateProfileString(KeyName, "FilterSection", Nothing, Speicher, Speicher.Length, INF_Datei_Pfad)
            KeyNeu = Left(Speicher, Zähler)
            If KeyNeu = FilterSection Then
                Exit For
            End If
        Next
        ' With no matching section nothing is written.
        If KeyNeu <> FilterSection Then Exit Sub
        ' Liste is read until the entry "LEER"; without it Liste needs at least 100 entries, or
        ' indexing past its end throws. Example: {"A", "B", "LEER"} writes ScanPath1=A and
        ' ScanPath2=B and stops, leaving any higher ScanPath keys as they were.
        For Schleife As Integer = 0 To 99

            If Liste(Schleife) = "LEER" Then
                Exit For
            End If

            ' + binds tighter than &, so the key is "ScanPath" & (Schleife + 1), numbered from 1
            ' while Liste is indexed from 0.
            EintragLoeschen(KeyNeu, "ScanPath" & Schleife + 1, INF_Datei_Pfad)
            WritePrivateProfileString(KeyNeu, "ScanPath" & Schleife + 1, Liste(Schleife), INF_Datei_Pfad)
        Next

    End Sub
    ''' <summary>
    ''' Writes Inhalt, wrapped in double quotes, as Description_GER in the FileInfo section of the
    ''' .INI beside the given .3DM path, using the same uppercase extension swap as
    ''' IniModellLesen_Beschreibung.
    ''' </summary>
    Public Function IniModellSchreiben_Beschreibung(ByVal INF_DateiPfad As String, ByVal Inhalt As String)

        INF_DateiPfad = Replace(UCase(INF_DateiPfad), ".3DM", ".INI")

        Dim Rtn As Integer
        Dim Speicher As String = New String(" "c, 1024)


        Rtn = 0

        WritePrivateProfileString("FileInfo", "Description_GER", Chr(34) & Inhalt & Chr(34), INF_DateiPfad)
        ' "Ok" is returned whatever the API call reported.
        Return "Ok"
    End Function

    ''' <summary>
    ''' Returns the Icon value from the header section of the INF at Suchpfad. A path ending in CDIn
    ''' or CDOut presets that name, but when the path is an existing file the value read from it
    ''' replaces the preset, giving an empty string if the Icon key is missing.
    ''' </summary>
    Public Function INF_Icon_Lesen(ByVal Suchpfad As String, ByVal UeberschriftEintrag As String) As String
        'Gibt Icon-name für entsprechenden Verzeichniss pfad zurück
        'wird benötigt um UEberprüfen ob für diesen Pfad bereits Icons vergeben sind
        'Prüfen ob für diesen Pfad bereits Symbole vergeben wurden
        Dim IconName As String = "", Trennzeichen As String = "-#-"
        Dim UeberschriftName As String = ""

        If Suchpfad.EndsWith("CDIn") = True Then
            IconName = "CDIn"
        End If

        If Suchpfad.EndsWith("CDOut") = True Then
            IconName = "CDOut"
        End If


        If System.IO.File.Exists(Suchpfad) = True Then
            Dim code As Integer
            Dim sr As New StreamReader(Suchpfad)
            ' Unlike the category readers, the full header is used here without dropping a
            ' trailing number.
            UeberschriftName = Replace(sr.ReadLine(), "[", "") 'First Line
            UeberschriftName = Replace(UeberschriftName, "]", "")
            sr.Close()
            sr.Dispose()

            Dim Speicher As String = New String(" "c, 1024)
            code = 0


            code = GetPrivateProfileString(UeberschriftName, "Icon", Nothing, Speicher, Speicher.Length, Suchpfad)
            Dim name As String = Left(Speicher, code)
            IconName = name

        End If

        Return IconName
    End Function

    ''' <summary>
    ''' Moves a model from a ".unp" path to the same path without ".unp", together with its .INI.
    ''' DateiUNP "C:\X.unp\A.3dm" gives DateiEntpackt "C:\X\A.3DM" and the INI paths
    ''' "C:\X.UNP\A.INI" and "C:\X\A.INI". Both branches below perform the same steps, and the
    ''' result is True unless a file operation throws.
    ''' </summary>
    Public Function DateiVerschieben(ByVal DateiUNP As String) As Boolean

        Dim Entpackt As Boolean = False
        Dim DateiEntpackt As String = Replace(UCase(DateiUNP), ".UNP", "")

        If IO.File.Exists(DateiEntpackt) = True Then
            Entpackt = True
        Else
            Entpackt = False
        End If

        ' For a missing file GetCreationTime returns a fixed early time instead of throwing, so an
        ' absent unpacked model counts as older and the ".unp" copy is moved in.
        Dim LetzteÄnderungUNP As DateTime = IO.File.GetCreationTime(DateiUNP)
        Dim LetzteÄnderungEntpackt As DateTime = IO.File.GetCreationTime(DateiEntpackt)


        Dim INIUnp = Replace(UCase(DateiUNP), ".3DM", ".INI")
        Dim INIEntpackt = Replace(UCase(DateiEntpackt), ".3DM", ".INI")

        ' The INI is always transferred: moved when no target exists, otherwise copied over the
        ' target with the source deleted; a missing source INI makes Move or Copy throw.
        If Entpackt = True Then
            If Not IO.File.Exists(INIEntpackt) = True Then
                IO.File.Move(INIUnp, INIEntpackt)
            Else
                IO.File.Copy(INIUnp, INIEntpackt, True)
                IO.File.Delete(INIUnp)
            End If

            ' The model file is only replaced when the unpacked copy was created before the ".unp"
            ' copy; otherwise the ".unp" model stays where it is.
            If LetzteÄnderungEntpackt < LetzteÄnderungUNP Then
                If Not IO.File.Exists(DateiEntpackt) = True Then
                    IO.File.Move(DateiUNP, DateiEntpackt)
                Else
                    IO.File.Copy(DateiUNP, DateiEntpackt, True)
                    IO.File.Delete(DateiUNP)
                End If
            End If

        Else
            'Wenn nicht entpackt EntpackteVersion erzeugen
            If Not IO.File.Exists(INIEntpackt) = True Then
                IO.File.Move(INIUnp, INIEntpackt)
            Else
                IO.File.Copy(INIUnp, INIEntpackt, True)
                IO.File.Delete(INIUnp)
            End If

            If LetzteÄnderungEntpackt < LetzteÄnderungUNP Then
                If Not IO.File.Exists(DateiEntpackt) = True Then
                    IO.File.Move(DateiUNP, DateiEntpackt)
                Else
                    IO.File.Copy(DateiUNP, DateiEntpackt, True)
                    IO.File.Delete(DateiUNP)
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds a list for a category INF: an optional CDIn or CDOut marker, the header section's
    ''' display name, the name of each numbered child section in order, and finally the child base
    ''' name. Sprache "DE" selects Name_GER; any other value selects Name_ENG.
    ''' </summary>
    Public Function INF_Lesen(ByVal Suchpfad As String, ByVal Sprache As String) As List(Of String)
        'Benötigt: beide ini-Dateien sowie creator_original.inf
        Dim List_Zurueck As New List(Of String)
        Dim Rtn As Integer
        Dim Speicher As String = New String(" "c, 1024)
        Dim KeyNameNeu As String = ""
        Rtn = 0
        Dim KeyName As String = ""
        Dim Ueberschrift As String = ""

        ' The marker is added even when no file exists at that path, which then gives a
        ' one-element list.
        If Suchpfad.EndsWith("CDIn") = True Then
            List_Zurueck.Add("CDIn")
        End If

        If Suchpfad.EndsWith("CDOut") = True Then
            List_Zurueck.Add("CDOut")
        End If

        If IO.File.Exists(Suchpfad) Then

            Dim sr As New StreamReader(Suchpfad)
            Ueberschrift = Replace(sr.ReadLine(), "[", "") 'First Line
            Ueberschrift = Replace(Ueberschrift, "]", "")
            sr.Close()
            sr.Dispose()

            ' The language choice applies to the header for every file, but the child lookup below
            ' ignores Sprache for the two creator files.
            If Sprache = "DE" Then
                Rtn = GetPrivateProfileString(Ueberschrift, "Name_GER", Nothing, Speicher, Speicher.Length, Suchpfad)
            Else
                Rtn = GetPrivateProfileString(Ueberschrift, "Name_ENG", Nothing, Speicher, Speicher.Length, Suchpfad)
            End If


            List_Zurueck.Add(Left(Speicher, Rtn))

            Dim Laenge As Integer = Ueberschrift.Length

            ' creator_model.inf and creator_original.inf use three-digit numbers and a plain Name
            ' key, so "[Modelle000]" gives base "Modelle" and children Modelle001, Modelle002 and
            ' so on; any other file, e.g. "[Signale00]", gives base "Signale" and children
            ' Signale01, Signale02. The file-name test is case-sensitive.
            If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") = True Then
                Ueberschrift = Left(Ueberschrift, Laenge - 3)
            Else
                Ueberschrift = Left(Ueberschrift, Laenge - 2)
            End If

            For Schleife As Integer = 1 To 3000

                If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") = True Then
                    KeyNameNeu = Format(Schleife, "000")
                Else
                    KeyNameNeu = Format(Schleife, "00")
                End If

                KeyName = Ueberschrift & KeyNameNeu

                If Suchpfad.Contains("creator_model.inf") = True Or Suchpfad.Contains("creator_original.inf") = True Then
                    Rtn = GetPrivateProfileString(KeyName, "Name", Nothing, Speicher, Speicher.Length, Suchpfad)
                Else
                    If Sprache = "DE" Then
                        Rtn = GetPrivateProfileString(KeyName, "Name_GER", Nothing, Speicher, Speicher.Length, Suchpfad)
                    Else
                        Rtn = GetPrivateProfileString(KeyName, "Name_ENG", Nothing, Speicher, Speicher.Length, Suchpfad)
                    End If

                End If

                ' The first child with a missing or empty name ends the scan, and the base name is
                ' appended as the last element; if all 3000 children have names, no base name is
                ' added.
                If Rtn > 0 Then
                    List_Zurueck.Add(Left(Speicher, Rtn))
                Else
                    List_Zurueck.Add(Ueberschrift)
                    Exit For
                End If
            Next
        End If
        Return List_Zurueck
    End Function




End Class
