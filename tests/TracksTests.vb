Imports Tracks

Public Class TracksTests

    ' Four straight pieces of 10 m along X in track system 0; piece 2 is a switch whose branch
    ' leads to piece 4.
    Friend Shared Function Anlage() As XElement
        Dim Gleissystem = <Gleissystem TrackSystemNumber="1" type="Eisenbahn"/>
        For Each Nr In {1, 2, 3, 4}
            Dim X = If(Nr = 4, 2000, (Nr - 1) * 1000)
            Gleissystem.Add(<Gleis GleisID=<%= Nr %> clsid="x" Key_Id=<%= Nr %>>
                                <Dreibein>
                                    <Vektor x=<%= X %> y=<%= If(Nr = 4, 300, 500) %> z="0"/>
                                    <Vektor x="1" y="0" z="0"/>
                                    <Vektor x="0" y="1" z="0"/>
                                    <Vektor x="0" y="0" z="1"/>
                                </Dreibein>
                                <Charakteristik Kruemmung="0" Torsion="0" Fuehrungsverdrehung="0" Kurve="0" Laenge="1000.0"/>
                            </Gleis>)
        Next
        Gleissystem.Add(<Gleisverbindung GleisID1="1" Anschluss1="Ende" GleisID2="2" Anschluss2="Anfang"/>,
                        <Gleisverbindung GleisID1="2" Anschluss1="Ende" GleisID2="3" Anschluss2="Anfang"/>,
                        <Gleisverbindung GleisID1="2" Anschluss1="EndeAbzweig" GleisID2="4" Anschluss2="Anfang"/>)
        Return <sutrackp><%= Gleissystem %></sutrackp>
    End Function

    <Fact>
    Public Sub Gleise_mit_Nachbarn_lesen()
        Dim T As New Tracks.Tracks
        Dim XE = Anlage()
        Dim GLV As New List(Of Daten_Verbindung)
        For i = 0 To T.GL_Verbindung_Zaehlen(XE, 0) - 1
            GLV.Add(T.GL_Verbindung_Lesen(XE, 0, i))
        Next
        Assert.Equal(2, GLV(2).GleisAnschluss1)
        Dim Gleise As New List(Of Daten_Gleis)
        For i = 0 To T.GL_Zaehlen(XE, 0) - 1
            Gleise.Add(T.GL_Lesen(0, i, XE, 1, 2, 3, New List(Of Daten_Alle_Modelle), GLV, False))
        Next
        Assert.Equal(4, Gleise.Count)
        Dim Nachbarn = Gleise.Select(Function(g) {g.Anfang, g.Fahrt, g.Abzweig, g.KoAbzweig}).ToList()
        Assert.Equal({0, 2, 0, 0}, Nachbarn(0))
        Assert.Equal({1, 3, 4, 0}, Nachbarn(1))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(2))
        Assert.Equal({2, 0, 0, 0}, Nachbarn(3))
        ' Drawing coordinates: file units / 100, Y negated.
        Assert.Equal({10.0F, -5.0F, 20.0F, -5.0F}, {Gleise(1).SX, Gleise(1).SY, Gleise(1).ZX, Gleise(1).ZY})
        Assert.True(Gleise(1).Gerade)
        Assert.Equal(1, Gleise(1).GleisSystemID)
    End Sub

End Class
