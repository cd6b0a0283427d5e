Imports MyFunc

Public Class MyFuncTests

    <Fact>
    Public Sub INF_Eintrag_schreiben_lesen_und_loeschen()
        Dim Datei = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N") & ".inf")
        File.WriteAllText(Datei, "[Gleise00]" & vbCrLf & "Name_GER=""Kopf""" & vbCrLf & "[Gleise01]" & vbCrLf & "Name_GER=""Erste""" & vbCrLf)
        Dim L As New EepInstallLocator

        ' The first section without Name_GER is filled; values are stored quoted and read without.
        Assert.Equal("Gleise02", L.INF_Eintrag_Schreiben(Datei, "x.inf", "Neu", "5"))
        Assert.Equal("Neu", L.INI_Eintrag_Lesen(Datei, "gleise02", "NAME_GER"))
        Assert.Equal({"5"}, L.INF_Lesen_Einzelnen_Wert(Datei, 2, "Gleise", "Types", False))
        Assert.Contains("Name_FRA=""Neu""", File.ReadAllText(Datei))

        L.EintragLoeschen("Gleise02", "Types", Datei)
        Assert.Equal("", L.INI_Eintrag_Lesen(Datei, "Gleise02", "Types"))
        Assert.Equal("Neu", L.INI_Eintrag_Lesen(Datei, "Gleise02", "Name_GER"))

        L.AbschnittLoeschen("Gleise01", Datei)
        Assert.DoesNotContain("Erste", File.ReadAllText(Datei))
        Assert.Equal("Gleise01", L.INF_Eintrag_Schreiben(Datei, "x.inf", "Wieder", ""))
    End Sub

End Class
