' Reads settings from INI files through the Win32 GetPrivateProfileString API, and packs or
' unpacks bit fields inside integers. Lesen wraps a single API call, and Switch_Datei_Lesen and
' Language_Datei_Lesen build on it. TreeLesen calls the API directly to walk index.ini and the
' .inf files it lists, producing Daten_Tree records. IconIDfestlegen indexes the text list
' returned by Language_Datei_Lesen, so position i in that list normally holds key "M" & i. The
' class has no fields, and the bit helpers work only on their arguments, so its methods can be
' called in any order.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Funktionen

    ''' <summary>
    ''' Ansi declaration of the kernel32 INI reader. It writes the value into lpReturnedString and
    ''' returns the number of characters copied, not counting the terminating null. Callers
    ''' therefore pre-fill a 1024-space buffer and cut it with Left. When lpDefault is vbNullString,
    ''' a missing file, section or key returns length 0, which gives an empty result.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "kernel32" _
Alias "GetPrivateProfileStringA" _
(<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, _
<MarshalAs(UnmanagedType.LPStr)> ByVal lpSchlüsselName As String, _
<MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, _
ByVal lpReturnedString As String, _
ByVal nSize As Integer, _
<MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) _
As Integer

    Public Function TestBit(ByVal Value As Integer, ByVal BitNumber As Integer) As Boolean
        ' VB masks an Integer shift count to its low five bits, so BitNumber 32 tests bit 0 again
        ' and BitNumber 31 tests the sign bit.
        Dim iBitMask As Integer = 1 << BitNumber
        Return Value And iBitMask ' ungleich Null = true
    End Function


    ''' <summary>
    ''' Builds one Daten_Tree for each named section found in the .inf files that index.ini lists,
    ''' in index order. If the Static_Structures folder does not exist, Filelist stays empty and an
    ''' empty list is returned.
    ''' </summary>
    Public Function TreeLesen(_EEPResPath As String) As List(Of Daten_Tree)
        Dim Trees As New List(Of Daten_Tree)

        Dim _ResPath As String
        _ResPath = _EEPResPath & "\Categories\Static_Structures"

        Dim sPuffer As String
        Dim lFileCount, iLaenge As Integer
        Dim sNummer, sINIFile, sSchluessel As String

        Dim Filelist As New List(Of String)
        Dim DateiName As String = ""

        If My.Computer.FileSystem.DirectoryExists(_ResPath) = True Then
            sINIFile = _ResPath & "\index.ini"

            ' Format "00" pads only values below 10, so the keys run File00 to File99 and then
            ' File100 to File300. All 301 keys are queried, and a missing key does not end the
            ' loop.
            For lFileCount = 0 To 300
                sPuffer = New String(" "c, 1024)
                sNummer = Format(lFileCount, "00")
                sSchluessel = "File" & sNummer
                iLaenge = GetPrivateProfileString("TreeOrder", sSchluessel, vbNullString, sPuffer, sPuffer.Length, sINIFile)
                ' The upper-cased copy is used only for the filter, so the excluded names match in
                ' any letter case. The list keeps the name as it is spelled in index.ini.
                DateiName = UCase(Left(sPuffer, iLaenge))

                If DateiName <> "EMPTYLINE.INF" And DateiName <> "SOURCES.INF" And DateiName <> "" Then
                    Filelist.Add(Left(sPuffer, iLaenge))
                End If
            Next lFileCount
        End If

        Dim Bez As String
        Dim IniFile As StreamReader
        Dim i As Integer
        Dim ii As Integer
        Dim sNummer2, sName, sAbschnitt As String
        Dim CD_In As Boolean = False

        For Each InfDatei In Filelist

            Bez = ""

            ' The entry "CDIn" is not opened as a file; it only sets CD_In.
            If InfDatei = "CDIn" Then
                CD_In = True
            Else

                ' The first line of each listed file is taken as a section header such as
                ' "[Name_00]", and its brackets are removed.
                IniFile = New StreamReader(_ResPath & "\" & InfDatei)
                Bez = IniFile.ReadLine
                Bez = Replace(Bez, "[", "")
                Bez = Replace(Bez, "]", "")
                IniFile.Close()

                ' Keeps the text up to and including the last underscore, so "Name_00" becomes
                ' "Name_" and the sections Name_00, Name_01 and so on are probed. With no
                ' underscore, InStrRev returns 0, the prefix becomes empty, and the sections
                ' probed are "00", "01" and so on.
                ii = InStrRev(Bez, "_")
                Bez = Left(Bez, ii)

                For i = 0 To 300

                    sPuffer = New String(" "c, 1024)
                    sNummer2 = Format(i, "00")
                    sAbschnitt = Bez & sNummer2
                    iLaenge = GetPrivateProfileString(sAbschnitt, "Name_GER", vbNullString, sPuffer, sPuffer.Length, _ResPath & "\" & InfDatei)
                    sName = Left(sPuffer, iLaenge)

                    ' Reading stops at the first section whose Name_GER is missing or empty. Any
                    ' later sections in that file are not read, even if they exist.
                    If sName = "" Then Exit For
                    ' Datei holds only the file name, relative to the Static_Structures folder.
                    Trees.Add(New Daten_Tree With {.Datei = InfDatei, .Abschnitt = sAbschnitt, .Name = sName})

                Next i
            End If
        Next

        Return Trees
    End Function


    ''' <summary>
    ''' Returns _Ursprung with bits _Bit1 and _Bit2 both replaced by _Wert, working on bits 0 to 17
    ''' only. Example: _Ursprung 5 (bits 0 and 2), _Bit1 1, _Bit2 2, _Wert 1 gives 1+2+4 = 7, and
    ''' with _Wert 0 it gives 1. Bits 18 and above are lost, so 262145 becomes 1.
    ''' </summary>
    Public Function BitSetzen(ByVal _Ursprung As Integer, ByVal _Bit1 As Integer, ByVal _Bit2 As Integer, ByVal _Wert As Integer) As Integer
        Dim _Erg As Integer = 0

        ' Bit arrays have indices 0 to 17, so _Bit1 and _Bit2 must lie in that range. If the two
        ' are equal, only one bit changes.
        Dim l As Integer = 17
        Dim wert(l) As Integer
        Dim bez(l) As Byte
        Dim z As Integer = 1
        Dim i As Integer

        For i = 0 To l
            wert(i) = z
            z = z * 2
        Next

        For i = 0 To l
            ' Each bez(i) becomes 1 when bit i of _Ursprung is set, otherwise 0.
            bez(i) = If(_Ursprung And CType(Math.Pow(2, i), Long), 1, 0)
        Next

        bez(_Bit1) = _Wert
        bez(_Bit2) = _Wert
        z = 0

        ' Only a stored value of exactly 1 adds its power of two, so a _Wert of 2 leaves the
        ' chosen bits cleared.
        For Each a In bez
            If a = 1 Then
                _Erg = _Erg + wert(z)
            End If
            z = z + 1
        Next

        Return _Erg
    End Function

    ''' <summary>
    ''' Returns the low 16 bits of _Wenn plus the single bit 2^(_Dann+16). Example: _Wenn 5 and
    ''' _Dann 0 give 65536 + 5 = 65541.
    ''' </summary>
    Public Function BitSetzen_Wenn_Dann(ByVal _Wenn As Integer, ByVal _Dann As Integer) As Integer
        Dim _Erg As Integer
        Dim d As Integer = 1
        Dim s As Integer = 1
        Dim j As Integer
        Dim i As Integer

        ' The loop runs _Dann+16 times, so s ends at 2^(_Dann+16), and only its last value is kept
        ' in _Erg. From _Dann 15 upward the doubling exceeds the Integer range.
        For j = 0 To _Dann + 15
            s = s * 2
            _Erg = s
        Next
        ' Copies bits 0 to 15 of _Wenn on top of the high bit set above.
        For i = 0 To 15
            If TestBit(_Wenn, i) Then _Erg = _Erg + d
            d = d * 2
        Next
        Return _Erg
    End Function

    ''' <summary>
    ''' Extracts the bit field from _Bit1 to _Bit2, inclusive, and returns it shifted down so that
    ''' _Bit1 has weight 1. Example: _Wert 108 (bits 2, 3, 5 and 6), _Bit1 2, _Bit2 4 reads bits 1,
    ''' 1, 0 and returns 3. If _Bit1 is greater than _Bit2, the loop does not run and the result is
    ''' 0.
    ''' </summary>
    Public Function BitArrayAuswerten(ByVal _Wert As Integer, ByVal _Bit1 As Integer, ByVal _Bit2 As Integer) As Integer
        Dim wert As Integer
        Dim _Erg As Integer = 0
        Dim i As Integer
        Dim anz As Integer = 0
        Dim bez(40) As Byte

        For i = 0 To 40
            ' _Wert is widened to Long for the And, so a negative _Wert is sign-extended and bits
            ' 32 to 40 read as 1.
            bez(i) = If(_Wert And CType(Math.Pow(2, i), Long), 1, 0)
        Next

        ' A negative _Bit2 is used as its absolute value.
        If _Bit2 < 0 Then
            _Bit2 = _Bit2 * -1
        End If

        For i = _Bit1 To _Bit2
            anz = anz + 1

            If bez(i) = 1 Then
                ' anz is the position within the field, and a set bit at position anz adds
                ' 2^(anz-1), up to the 24th position.
                If anz = 1 Then wert = 1
                If anz = 2 Then wert = 2
                If anz = 3 Then wert = 4
                If anz = 4 Then wert = 8
                If anz = 5 Then wert = 16
                If anz = 6 Then wert = 32
                If anz = 7 Then wert = 64
                If anz = 8 Then wert = 128
                If anz = 9 Then wert = 256
                If anz = 10 Then wert = 512
                If anz = 11 Then wert = 1024
                If anz = 12 Then wert = 2048
                If anz = 13 Then wert = 4096
                If anz = 14 Then wert = 8192
                If anz = 15 Then wert = 16384
                If anz = 16 Then wert = 32768
                If anz = 17 Then wert = 65536
                If anz = 18 Then wert = 131072
                If anz = 19 Then wert = 262144
                If anz = 20 Then wert = 524288
                If anz = 21 Then wert = 1048576
                If anz = 22 Then wert = 2097152
                If anz = 23 Then wert = 4194304
                If anz = 24 Then wert = 8388608

                _Erg = _Erg + wert
            End If
        Next

        Return _Erg
    End Function

    ''' <summary>
    ''' Returns exactly four strings, the keys A, B, C and D of section "SW_" &amp; _ID, in that
    ''' order. A missing key adds an empty string, so the positions stay fixed. Example: _ID "3"
    ''' reads section SW_3.
    ''' </summary>
    Public Function Switch_Datei_Lesen(ByVal _FileName As String, ByVal _ID As String) As List(Of String)

        Dim Out As New List(Of String)

        Dim sw As String

        For x = 1 To 4
            sw = ""
            If x = 1 Then sw = Lesen("SW_" & _ID, "A", _FileName)
            If x = 2 Then sw = Lesen("SW_" & _ID, "B", _FileName)
            If x = 3 Then sw = Lesen("SW_" & _ID, "C", _FileName)
            If x = 4 Then sw = Lesen("SW_" & _ID, "D", _FileName)
            Out.Add(sw)
        Next

        Return Out

    End Function

    ''' <summary>
    ''' Collects the values of section "Text", keys M0, M1 and so on, until the first missing or
    ''' empty one. A gap therefore cuts off every later key, and the list index equals the key
    ''' number only up to that gap.
    ''' </summary>
    Public Function Language_Datei_Lesen(_FileName) As List(Of String)
        Dim Liste As New List(Of String)
        Dim ss As String
        Dim zahl As String = ""

        For i = 0 To 1000
            ' This reset has no effect, because the Format calls below overwrite zahl for every i.
            If i = 99 Then
                zahl = ""
            End If

            ' The later, narrower formats overwrite the earlier ones, so the key numbers are
            ' unpadded: M9, M10, M99, M100, up to M1000.
            If i <= 1000 Then
                zahl = Format(i, "000")
            End If
            If i < 100 Then
                zahl = Format(i, "00")
            End If
            If i < 10 Then
                zahl = Format(i, "0")
            End If

            ss = Lesen("Text", "M" & zahl, _FileName)
            If ss = "" Then
                Exit For
            End If
            Liste.Add(ss)
        Next
        Return Liste


    End Function


    ''' <summary>
    ''' Reads one value from the INI file, or an empty string when the file, section or key is
    ''' missing. The 1024-character buffer, including the terminating null, limits the value to 1023
    ''' characters, and longer values are truncated.
    ''' </summary>
    Public Function Lesen(ByRef _AppName As String, ByVal _Schluessel As String, ByVal _Datei As String) As String

        Dim iLaenge As Integer

        Dim sPuffer As String = New String(" "c, 1024)

        iLaenge = GetPrivateProfileString(_AppName, _Schluessel, vbNullString, sPuffer, sPuffer.Length, _Datei)
        Return Left(sPuffer, iLaenge)

    End Function

    ''' <summary>
    ''' Maps a name by its leading "_N_0" prefix to a fixed list of six strings: the number N, four
    ''' further numbers, and one entry of LTexte. Because every prefix ends in "_0", "_1_0" cannot
    ''' match a name starting "_10_0" or "_1000_0", so the order of the branches does not change the
    ''' result.
    ''' </summary>
    Public Function IconIDfestlegen(_Name As String, LTexte As List(Of String)) As List(Of String)
        Dim _erg As New List(Of String)

        If _Name.StartsWith("_1_0") Then
            ' The integers are converted to text when they are added, so this branch yields "1",
            ' "1", "2", "1", "0".
            _erg.Add(1)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(0)
            ' With a complete language file, LTexte(83) is the value of key M83.
            _erg.Add(LTexte(83))
        ElseIf _Name.StartsWith("_2_0") Then
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(6)
            _erg.Add(0)
            _erg.Add(LTexte(84))
        ElseIf _Name.StartsWith("_3_0") Then
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(1)
            _erg.Add(LTexte(83))
        ElseIf _Name.StartsWith("_4_0") Then
            _erg.Add(4)
            _erg.Add(1)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(LTexte(83))
        ElseIf _Name.StartsWith("_5_0") Then
            _erg.Add(5)
            _erg.Add(1)
            _erg.Add(4)
            _erg.Add(6)
            _erg.Add(1)
            _erg.Add(LTexte(85))

        ElseIf _Name.StartsWith("_6_0") Then
            _erg.Add(6)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(0)
            _erg.Add(LTexte(86))
        ElseIf _Name.StartsWith("_7_0") Then
            _erg.Add(7)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(LTexte(86))
        ElseIf _Name.StartsWith("_8_0") Then
            _erg.Add(8)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(LTexte(86))

        ElseIf _Name.StartsWith("_9_0") Then
            _erg.Add(9)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(LTexte(86))
        ElseIf _Name.StartsWith("_10_0") Then
            _erg.Add(10)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(LTexte(87))

        ElseIf _Name.StartsWith("_11_0") Then
            _erg.Add(11)
            _erg.Add(1)
            _erg.Add(0)
            _erg.Add(4)
            _erg.Add(1)
            _erg.Add(LTexte(87))

        ElseIf _Name.StartsWith("_12_0") Then
            _erg.Add(12)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_13_0") Then
            _erg.Add(13)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(0)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_14_0") Then
            _erg.Add(14)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(1)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_15_0") Then
            _erg.Add(15)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_16_0") Then
            _erg.Add(16)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_17_0") Then
            _erg.Add(17)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_18_0") Then
            _erg.Add(18)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_19_0") Then
            _erg.Add(19)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(0)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_20_0") Then
            _erg.Add(20)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(4)
            _erg.Add(1)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_21_0") Then
            _erg.Add(21)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_22_0") Then
            _erg.Add(22)
            _erg.Add(2)
            _erg.Add(4)
            _erg.Add(5)
            _erg.Add(0)
            _erg.Add(LTexte(89))

        ElseIf _Name.StartsWith("_23_0") Then
            _erg.Add(23)
            _erg.Add(2)
            _erg.Add(4)
            _erg.Add(5)
            _erg.Add(1)
            _erg.Add(LTexte(89))

        ElseIf _Name.StartsWith("_24_0") Then
            _erg.Add(24)
            _erg.Add(2)
            _erg.Add(4)
            _erg.Add(6)
            _erg.Add(0)
            _erg.Add(LTexte(90))

        ElseIf _Name.StartsWith("_25_0") Then
            _erg.Add(25)
            _erg.Add(2)
            _erg.Add(4)
            _erg.Add(6)
            _erg.Add(1)
            _erg.Add(LTexte(90))

        ElseIf _Name.StartsWith("_26_0") Then
            _erg.Add(26)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(1)
            _erg.Add(0)
            _erg.Add(LTexte(91))

        ElseIf _Name.StartsWith("_27_0") Then
            _erg.Add(27)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(1)
            _erg.Add(1)
            _erg.Add(LTexte(91))

        ElseIf _Name.StartsWith("_28_0") Then
            _erg.Add(28)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(0)
            _erg.Add(LTexte(92))

        ElseIf _Name.StartsWith("_29_0") Then
            _erg.Add(29)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(LTexte(92))

        ElseIf _Name.StartsWith("_30_0") Then
            _erg.Add(30)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(LTexte(93))

        ElseIf _Name.StartsWith("_31_0") Then
            _erg.Add(31)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(LTexte(93))

        ElseIf _Name.StartsWith("_32_0") Then
            _erg.Add(32)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(5)
            _erg.Add(0)
            _erg.Add(LTexte(87))

        ElseIf _Name.StartsWith("_33_0") Then
            _erg.Add(33)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(5)
            _erg.Add(1)
            _erg.Add(LTexte(87))

        ElseIf _Name.StartsWith("_34_0") Then
            _erg.Add(34)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(5)
            _erg.Add(2)
            _erg.Add(LTexte(87))

        ElseIf _Name.StartsWith("_35_0") Then
            _erg.Add(35)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(5)
            _erg.Add(3)
            _erg.Add(LTexte(87))
        ElseIf _Name.StartsWith("_36_0") Then
            _erg.Add(36)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(1)
            _erg.Add(0)
            ' This branch needs LTexte to have at least 142 entries; each other branch needs only
            ' the single index it reads.
            _erg.Add(LTexte(141))

        ElseIf _Name.StartsWith("_96_0") Then
            _erg.Add(96)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(LTexte(94))

        ElseIf _Name.StartsWith("_97_0") Then
            _erg.Add(97)
            _erg.Add(1)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(LTexte(94))

        ElseIf _Name.StartsWith("_98_0") Then
            _erg.Add(98)
            _erg.Add(2)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(LTexte(94))

        ElseIf _Name.StartsWith("_99_0") Then
            _erg.Add(99)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(LTexte(95))

        ElseIf _Name.StartsWith("_1000_0") Then
            _erg.Add(1000)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(0)
            _erg.Add(LTexte(95))

        ElseIf _Name.StartsWith("_1001_0") Then
            _erg.Add(1001)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(LTexte(95))

        ElseIf _Name.StartsWith("_1002_0") Then
            _erg.Add(1002)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(2)
            _erg.Add(LTexte(95))

        ElseIf _Name.StartsWith("_40_0") Then
            _erg.Add(40)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_41_0") Then
            _erg.Add(41)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_42_0") Then
            _erg.Add(42)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_43_0") Then
            _erg.Add(43)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_1003_0") Then
            _erg.Add(1003)
            _erg.Add(4)
            _erg.Add(0)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_45_0") Then
            _erg.Add(45)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(1)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_46_0") Then
            _erg.Add(46)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(1)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_47_0") Then
            _erg.Add(47)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(0)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_48_0") Then
            _erg.Add(48)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(3)
            _erg.Add(LTexte(88))

        ElseIf _Name.StartsWith("_49_0") Then
            _erg.Add(49)
            _erg.Add(1)
            _erg.Add(2)
            _erg.Add(3)
            _erg.Add(2)
            _erg.Add(LTexte(88))
        Else
            ' An unmatched name yields only three entries, "0", "0", "0", with no text. Callers
            ' must check Count before reading indices 3 to 5.
            _erg.Add(0)
            _erg.Add(0)
            _erg.Add(0)
        End If

        Return _erg
    End Function
End Class
