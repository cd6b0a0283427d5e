Imports Builder

Public Class BuilderTests

    <Fact>
    Public Sub Lesen_liest_Wert_aus_INI()
        Dim Datei = Path.Combine(Path.GetTempPath(), "bt_" & Guid.NewGuid().ToString("N") & ".ini")
        File.WriteAllText(Datei, "[Text]" & vbCrLf & "M0 = Hallo" & vbCrLf)
        Dim F As New Funktionen
        Assert.Equal("Hallo", F.Lesen("text", "m0", Datei))
        Assert.Equal("", F.Lesen("Text", "M1", Datei))
    End Sub

End Class
