Imports MelbeTec
Imports MelbeTec.Module1
Imports Tracks

''' <summary>
''' The program's jobs as a user does them, run in the child process (see Oberflaeche): Form1
''' starts on the demo layout of the EEP stand-in and is worked through its own handlers.
''' </summary>
Public Module Ablaeufe

    Private ReadOnly Property F As MelbeTec.Form1
        Get
            Return Global.MelbeTec.My.MyProject.Forms.Form1
        End Get
    End Property

    Private Function Starten() As MelbeTec.Form1
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    Private Function Kachel(X As Integer, Y As Integer) As Panel
        Return F.Panel2.Controls.Cast(Of Panel).First(Function(k) k.Tag.Position_X = X And k.Tag.Position_Y = Y)
    End Function

    Private Sub Druecken(K As Panel, Optional Taste As MouseButtons = MouseButtons.Left)
        Dim Maus As New MouseEventArgs(Taste, 1, 5, 5, 0)
        F.AKTION_BUTTON1_MOUESEDOWN(K, Maus)
        F.AKTION_BUTTON_MOUESEUP(K, Maus)
    End Sub

    ''' <summary>
    ''' Chooses icon _IconID on palette tab _Reiter (0 to 3) the way a click on it does.
    ''' </summary>
    Private Sub IconWaehlen(Reiter As Integer, IconID As Integer)
        Dim E = Global.MelbeTec.My.MyProject.Forms.frm_Elemente
        E.TabControl1.SelectedIndex = Reiter
        E.TabControl1_Click(Nothing, Nothing)
        E.AKTION_BUTTON(E.TabControl1.TabPages(Reiter).Controls.Cast(Of Control).First(Function(k) k.Tag.IconId = IconID), EventArgs.Empty)
    End Sub

    Private Sub Setzen(Reiter As Integer, IconID As Integer, X As Integer, Y As Integer)
        IconWaehlen(Reiter, IconID)
        Druecken(Kachel(X, Y))
        IMG = Nothing
    End Sub

    Private Function Gleis(System As Integer, ID As Integer) As Daten_Gleis
        Return Liste_Gleise.Single(Function(g) g.GleisSystemID = System And g.GleisID = ID)
    End Function

#Region "Start"

    Public Sub Start()
        Starten()
        Assert.Equal("MelbeTec - RESOURCEN/ANLAGEN/DEMO.ANL3", F.Text)
        Assert.Equal(50, F.Panel2.Controls.Count)
        Assert.Equal({10, 5}, {AnzahlSpalten, AnzahlZeilen})
        Assert.True(Global.MelbeTec.My.MyProject.Forms.frm_Elemente.TabPage1.Controls.Count > 0)

        Assert.Equal(10, Liste_Gleise.Count)
        Assert.Equal({1, 3, 4, 0}, {Gleis(1, 2).Anfang, Gleis(1, 2).Fahrt, Gleis(1, 2).Abzweig, Gleis(1, 2).KoAbzweig})
        Assert.Equal({2, 5}, {Gleis(1, 4).Anfang, Gleis(1, 4).Fahrt})
        ' The tram pass must not see the connections of the rail pass.
        Assert.Equal({1, 0, 0}, {Gleis(2, 2).Anfang, Gleis(2, 2).Fahrt, Gleis(2, 2).Abzweig})
        Assert.Equal("Standardgleis", Gleis(1, 1).StilName)

        Assert.Equal({7, 8, 21}, ListeSignale.Select(Function(s) s.Key_ID))
        Assert.Equal({"Bahnhof", "Stellwerk"}, ListeKamera.Select(Function(k) k.name))
        Assert.Equal(25.0F, ListeKamera3D.Single().SX)
        Assert.NotEmpty(ListeSignaleH)
    End Sub

    ''' <summary>
    ''' Prints the title of the message the start shows; a start that goes through prints
    ''' GESTARTET.
    ''' </summary>
    Public Sub Start_Fehler()
        Bestaetigen(DialogResult.OK)
        Starten()
        Console.WriteLine("GESTARTET")
    End Sub

#End Region

End Module
