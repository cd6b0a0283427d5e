Imports Microsoft.Win32
Imports MyFunc

''' <summary>
''' MyFunc's registry lookups, run by Oberflaeche.Kind in a child process whose Mono registry
''' (MONO_REGISTRY_PATH, and HOME for the current user) is a fresh folder.
''' </summary>
Public Module Registrierung

    Private ReadOnly L As New EepInstallLocator

    Private Sub Schreiben(Hive As RegistryHive, Schluessel As String, ParamArray Werte() As Object)
        Using K = RegistryKey.OpenBaseKey(Hive, RegistryView.Default).CreateSubKey(Schluessel)
            For i = 0 To Werte.Length - 1 Step 2
                K.SetValue(Werte(i), Werte(i + 1))
            Next
        End Using
    End Sub

    Private Sub EEXP(Schluessel As String, Ordner As String, CtrlWindow As String, Version As Integer)
        Schreiben(RegistryHive.LocalMachine, Schluessel, "Directory", Ordner, "ResBase", Ordner & "\Res", "CtrlWindow", CtrlWindow, "Scan", "S", "Version", Version, "LastAnl", "A.anl3")
    End Sub

    Public Sub Starten_je_Version()
        Assert.Null(L.Starten(7))
        Assert.Null(L.Starten(13))

        EEXP("SOFTWARE\Trend\EEP 7.00\EEXP", "C:\EEP7", "1", 7 * 65536 + 2)
        Assert.Equal("C:\EEP7--##--C:\EEP7\Res--##--2--##--True--##--S", L.Starten(7))
        EEXP("SOFTWARE\Wow6432Node\Trend\EEP 8.00\EEXP", "C:\EEP8", "0", 8 * 65536 + 1)
        Assert.Equal("C:\EEP8--##--C:\EEP8\Res--##--1--##--False--##--S", L.Starten(8))
        ' A control-window value that is no number drops the block.
        EEXP("SOFTWARE\Trend\EEP 9.00\EEXP", "C:\EEP9", "nein", 9 * 65536)
        Assert.Null(L.Starten(9))

        ' From 10 on the last layout is part of the result; 100 reads the key of 10 without the
        ' control window and scan, with the resources in the EEP folder.
        EEXP("SOFTWARE\Trend\EEP 10.00\EEXP", "C:\EEP10", "1", 10 * 65536 + 5)
        Assert.Equal("C:\EEP10--##--C:\EEP10\Res--##--5--##--True--##--S--##--A.anl3", L.Starten(10))
        Assert.Equal("C:\EEP10--##--C:\EEP10\Resourcen--##--5--##--False--##----##--A.anl3", L.Starten(100))

        ' 11 takes the folder from the machine and the rest from the first user that has the key.
        EEXP("SOFTWARE\Trend\EEP 11.00\EEXP", "C:\EEP11", "0", 0)
        Assert.Equal("C:\EEP11--##--C:\EEP11\Res--##--0--##--False--##--S--##--A.anl3", L.Starten(11))
        EEXP("SOFTWARE\Trend\EEP 11.00\EEXP", "C:\EEP11", "0", 11 * 65536 + 4)
        Assert.Equal("C:\EEP11--##--C:\EEP11\Res--##--4--##--False--##--S--##--A.anl3", L.Starten(11))
        Schreiben(RegistryHive.Users, "S-1-5-21-1\Software\Trend\EEP 11.00\EEXP", "LastAnl", "U.anl3", "CtrlWindow", "1", "Scan", "U", "Version", 11 * 65536 + 3)
        Assert.Equal("C:\EEP11--##--C:\EEP11\Resourcen--##--3--##--True--##--U--##--U.anl3", L.Starten(11))

        ' 12: the native key wins over Wow6432Node, the user's over both; each minor version is
        ' what the value holds beyond 12 * 65536.
        EEXP("SOFTWARE\Wow6432Node\Trend\EEP 12.00\EEXP", "C:\Alt", "0", 12 * 65536 + 1)
        Assert.Equal("C:\Alt--##--C:\Alt\Res--##--1--##--False--##--S--##--A.anl3", L.Starten(12))
        EEXP("SOFTWARE\Trend\EEP 12.00\EEXP", "C:\EEP12", "0", 12 * 65536 + 2)
        Assert.Equal("C:\EEP12--##--C:\EEP12\Res--##--2--##--False--##--S--##--A.anl3", L.Starten(12))
        Schreiben(RegistryHive.Users, "S-1-5-21-1\Software\Trend\EEP 12.00\EEXP", "LastAnl", "U.anl3", "CtrlWindow", "1", "Scan", "U", "Version", 12 * 65536 + 3)
        Assert.Equal("C:\EEP12--##--C:\EEP12\Resourcen--##--3--##--True--##--U--##--U.anl3", L.Starten(12))
    End Sub

    Public Sub HomeNos_je_Version()
        Dim Felder = {"AppPath", "Directory", "Init", "Modelle", "Parallels", "PathBG", "PathKONL", "PathKONS", "PathMOD2", "PathMODL", "PathMODS", "PathMOVS", "PathMOVL"}
        Schreiben(RegistryHive.LocalMachine, "SOFTWARE\Trend\NOSHOME 9.00", Felder.SelectMany(Function(f) {f, f & "9"}).ToArray())
        Dim N = L.StartenHomeNos(9)
        Assert.Equal({"AppPath9", "Directory9", "PathMOVL9"}, {N.AppPath, N.Directory, N.PathMOVL})

        ' Wow6432Node overrides field by field up to its first missing value.
        Schreiben(RegistryHive.LocalMachine, "SOFTWARE\Wow6432Node\Trend\NOSHOME 9.00", "AppPath", "W", "Directory", "W")
        N = L.StartenHomeNos(9)
        Assert.Equal({"W", "W", "Init9"}, {N.AppPath, N.Directory, N.Init})

        ' 11 reads the current user's hive.
        Schreiben(RegistryHive.CurrentUser, "SOFTWARE\Trend\NOSHOME 11.00", Felder.SelectMany(Function(f) {f, f & "11"}).ToArray())
        Assert.Equal("Modelle11", L.StartenHomeNos(11).Modelle)
        Assert.Null(L.StartenHomeNos(12).AppPath)
    End Sub

    Public Sub Registrierungscode()
        Dim Zweig = "SOFTWARE\Test\Zweig"
        ' On a first run the first branch seeds its values; the second is opened read-only, cannot
        ' seed and gives up, so the code comes from the first. No trial mark is set.
        Dim Code = Split(L.Wizzard_Pruefen(3, Zweig, Zweig & "2", False), "--##--")
        Assert.Equal(13, Code.Length)
        Assert.Equal({"1", "8", "9"}, Code.Take(3))
        Assert.Equal({"1652", "False", "1"}, Code.Skip(10))

        ' With its values in place the second branch runs through and its code replaces the first.
        Dim Wieder = Split(L.Wizzard_Pruefen(3, Zweig, Zweig, False), "--##--")
        Assert.Equal(Code.Take(12), Wieder.Take(12))
        Assert.Equal("2", Wieder(12))
    End Sub

End Module

Public Class RegistrierungTests

    <Theory>
    <InlineData("Starten_je_Version")>
    <InlineData("HomeNos_je_Version")>
    <InlineData("Registrierungscode")>
    Public Sub Registry_Ablauf(Name As String)
        Dim Leer = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Leer)
        Dim Ergebnis = Kind(Name, Leer)
        Assert.True(Ergebnis.Item1 = 0, Ergebnis.Item2)
    End Sub

End Class
