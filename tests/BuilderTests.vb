Imports Builder

''' <summary>
''' Each test writes its input to a new temporary file and checks what Funktionen reads from it; the
''' files are left behind.
''' </summary>
Public Class BuilderTests

    Private Shared Function IniDatei(Inhalt As String) As String
        Dim Datei = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N") & ".ini")
        File.WriteAllText(Datei, Inhalt)
        Return Datei
    End Function

    <Fact>
    Public Sub Lesen_ohne_Gross_Klein_mit_Backslash_Pfad()
        Dim Datei = IniDatei("[Text]" & vbCrLf & "M0 = Hallo" & vbCrLf & "[Andere]" & vbCrLf & "M1=x" & vbCrLf)
        Dim F As New Funktionen
        ' Section and key match regardless of case, spaces around the equals sign are dropped, and
        ' the path still resolves with its slashes turned into backslashes.
        Assert.Equal("Hallo", F.Lesen("text", "m0", Datei.Replace("/", "\")))
        ' M1 lies in another section; unfound keys and absent files both read as an empty string.
        Assert.Equal("", F.Lesen("Text", "M1", Datei))
        Assert.Equal("", F.Lesen("Text", "M0", Datei & ".fehlt"))
    End Sub

    <Fact>
    Public Sub Language_Datei_Lesen_endet_an_erster_Luecke()
        ' M2 is absent, so the list ends after M1 and M3 is never read; ß must come back
        ' unchanged.
        Dim Datei = IniDatei("[Text]" & vbCrLf & "M0=Null" & vbCrLf & "M1=Straße" & vbCrLf & "M3=Drei" & vbCrLf)
        Dim Liste = New Funktionen().Language_Datei_Lesen(Datei)
        Assert.Equal({"Null", "Straße"}, Liste)
    End Sub

    <Fact>
    Public Sub Switch_Datei_Lesen_gibt_immer_vier_Eintraege()
        Dim Datei = IniDatei("[SW_5]" & vbCrLf & "A=1" & vbCrLf & "B=2" & vbCrLf & "D=4" & vbCrLf)
        ' Keys A to D of section SW_ plus the number fill four slots; absent C leaves an empty
        ' one.
        Assert.Equal({"1", "2", "", "4"}, New Funktionen().Switch_Datei_Lesen(Datei, "5"))
        Assert.Equal({"", "", "", ""}, New Funktionen().Switch_Datei_Lesen(Datei, "6"))
    End Sub

    <Fact>
    Public Sub TreeLesen_liefert_Namen_bis_zur_Luecke()
        Dim Res = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Dim Ordner = Path.Combine(Res, "Categories", "Static_Structures")
        Directory.CreateDirectory(Ordner)
        ' EmptyLine.inf has no file; the names come from Bahn.inf and stop before Bahn_03, as
        ' Bahn_02 is absent.
        File.WriteAllText(Path.Combine(Ordner, "index.ini"), "[TreeOrder]" & vbCrLf & "File00=Bahn.inf" & vbCrLf & "File01=EmptyLine.inf" & vbCrLf)
        File.WriteAllText(Path.Combine(Ordner, "Bahn.inf"), "[Bahn_00]" & vbCrLf & "Name_GER=Gleise" & vbCrLf & "[Bahn_01]" & vbCrLf & "Name_GER=Weichen" & vbCrLf & "[Bahn_03]" & vbCrLf & "Name_GER=Nie" & vbCrLf)
        Dim Trees = New Funktionen().TreeLesen(Res)
        Assert.Equal({"Gleise", "Weichen"}, Trees.Select(Function(t) t.Name))
        Assert.Equal("Bahn_01", Trees(1).Abschnitt)
        Assert.Equal("Bahn.inf", Trees(1).Datei)
    End Sub

    <Fact>
    Public Sub Bit_Regeln()
        Dim F As New Funktionen
        Assert.True(F.TestBit(5, 2))
        Assert.False(F.TestBit(5, 1))
        Assert.True(F.TestBit(1, 32)) ' shift count masked to 5 bits
        ' 5 is binary 101; all three flags 1 give 7, all 0 give 4, so bit 2 stays either way.
        Assert.Equal(7, F.BitSetzen(5, 1, 1, 1))
        Assert.Equal(4, F.BitSetzen(5, 0, 0, 0))
        Assert.Equal(1, F.BitSetzen(&H40001, 3, 3, 0)) ' bits from 18 on are dropped
        ' Worked: 5 with 0 gains bit 16; &H1FFFF with 1 loses bit 16, gains bit 17 and keeps its
        ' low 16 bits.
        Assert.Equal(65541, F.BitSetzen_Wenn_Dann(5, 0))
        Assert.Equal(131072 + &HFFFF, F.BitSetzen_Wenn_Dann(&H1FFFF, 1))
        Assert.Equal(3, F.BitArrayAuswerten(108, 2, 4))
        Assert.Equal(3, F.BitArrayAuswerten(108, 2, -4))
        Assert.Equal(0, F.BitArrayAuswerten(108, 5, 4))
    End Sub

    <Fact>
    Public Sub IconIDfestlegen_bekannt_und_unbekannt()
        ' Texts T0 to T148 cover both known IDs; an unknown ID gives three zeros and no text.
        Dim Texte = Enumerable.Range(0, 149).Select(Function(i) "T" & i).ToList()
        Dim F As New Funktionen
        Assert.Equal({"10", "1", "2", "4", "0", "T87"}, F.IconIDfestlegen("_10_0", Texte))
        Assert.Equal({"36", "4", "0", "1", "0", "T141"}, F.IconIDfestlegen("_36_0", Texte))
        Assert.Equal({"0", "0", "0"}, F.IconIDfestlegen("_77_0", Texte))
    End Sub

End Class
