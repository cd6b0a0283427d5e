Imports MelbeTec
Imports MelbeTec.Module1
Imports Tracks

''' <summary>
''' The program's jobs as a user does them, run in the child process (see Oberflaeche): Form1
''' starts on the demo layout of the EEP stand-in and is worked through its own handlers.
''' </summary>
Public Module Ablaeufe

    ''' <summary>
    ''' Every helper and job reaches the window through this default instance of Form1, so all of
    ''' them act on the same form and on the module-level state it fills.
    ''' </summary>
    Private ReadOnly Property F As MelbeTec.Form1
        Get
            Return Global.MelbeTec.My.MyProject.Forms.Form1
        End Get
    End Property

    Private Function Starten() As MelbeTec.Form1
        ' Show raises the form's load work, and DoEvents then handles the messages it queued, so
        ' the tiles and palette exist before a job looks at them.
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    Private Function Kachel(X As Integer, Y As Integer) As Panel
        ' Matches on the Tag's Position_X and Position_Y, not on the panel's place on screen.
        ' First throws when no tile has these coordinates, for example Kachel(11, 1) on the 10 x 5
        ' demo board.
        Return F.Panel2.Controls.Cast(Of Panel).First(Function(k) k.Tag.Position_X = X And k.Tag.Position_Y = Y)
    End Function

    Private Sub Druecken(K As Panel, Optional Taste As MouseButtons = MouseButtons.Left)
        ' Builds one left or right click at (5, 5) inside the tile and passes the same arguments
        ' to the down and then the up handler, in the order a real click raises them.
        Dim Maus As New MouseEventArgs(Taste, 1, 5, 5, 0)
        F.AKTION_BUTTON_MOUSEDOWN(K, Maus)
        F.AKTION_BUTTON_MOUSEUP(K, Maus)
    End Sub

    ''' <summary>
    ''' Shift pressed (True) or released on the main window, through its key handlers.
    ''' </summary>
    Private Sub Umschalt(Gedrueckt As Boolean)
        ' Both key handlers are non-public instance methods, so they are reached through
        ' reflection with NonPublic Or Instance, and F is passed as the sender.
        GetType(MelbeTec.Form1).GetMethod(If(Gedrueckt, "Form1_KeyDown", "Form1_KeyUp"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {F, New KeyEventArgs(Keys.ShiftKey)})
    End Sub

    ''' <summary>
    ''' Chooses icon _IconID on palette tab _Reiter (0 to 3) the way a click on it does.
    ''' </summary>
    Private Sub IconWaehlen(Reiter As Integer, IconID As Integer)
        Dim E = Global.MelbeTec.My.MyProject.Forms.frm_Elemente
        ' Setting SelectedIndex alone does not stand for the click, so the tab's click handler is
        ' called by hand right after.
        E.TabControl1.SelectedIndex = Reiter
        E.TabControl1_Click(Nothing, Nothing)
        ' Picks the palette control on that tab whose Tag.IconId equals IconID. First throws if
        ' the tab holds no such icon.
        E.AKTION_BUTTON(E.TabControl1.TabPages(Reiter).Controls.Cast(Of Control).First(Function(k) k.Tag.IconId = IconID), EventArgs.Empty)
    End Sub

    Private Sub Setzen(Reiter As Integer, IconID As Integer, X As Integer, Y As Integer)
        IconWaehlen(Reiter, IconID)
        Druecken(Kachel(X, Y))
        ' With IMG cleared, a later Druecken only selects a tile and does not place the icon
        ' again. In Spalten_und_Zeilen the tile clicked right after Setzen stays empty.
        IMG = Nothing
    End Sub

    Private Function Gleis(System As Integer, ID As Integer) As Daten_Gleis
        ' Both numbers are needed because track IDs repeat across systems, as Gleis(1, 2) and
        ' Gleis(2, 2) show. Single throws when no track or more than one track matches.
        Return Liste_Gleise.Single(Function(g) g.GleisSystemID = System And g.GleisID = ID)
    End Function

#Region "Start"

    Public Sub Start()
        Starten()
        Assert.Equal("MelbeTec - RESOURCEN/ANLAGEN/DEMO.ANL3", F.Text)
        ' The demo layout builds 10 columns times 5 rows, so 50 tile panels.
        Assert.Equal(50, F.Panel2.Controls.Count)
        Assert.Equal({10, 5}, {AnzahlSpalten, AnzahlZeilen})
        Assert.True(Global.MelbeTec.My.MyProject.Forms.frm_Elemente.TabPage1.Controls.Count > 0)

        Assert.Equal(10, Liste_Gleise.Count)
        ' Track 2 of the rail system starts at 1, goes on to 3 and branches to 4. Gleise_zuordnen
        ' relies on this for switch 3.
        Assert.Equal({1, 3, 4, 0}, {Gleis(1, 2).Anfang, Gleis(1, 2).Fahrt, Gleis(1, 2).Abzweig, Gleis(1, 2).KoAbzweig})
        Assert.Equal({2, 5}, {Gleis(1, 4).Anfang, Gleis(1, 4).Fahrt})
        ' The tram pass must not see the connections of the rail pass.
        Assert.Equal({1, 0, 0}, {Gleis(2, 2).Anfang, Gleis(2, 2).Fahrt, Gleis(2, 2).Abzweig})
        Assert.Equal("Standardgleis", Gleis(1, 1).StilName)

        ' The demo's signals keep the order 7, 8, 21, and its cameras the order Bahnhof,
        ' Stellwerk.
        Assert.Equal({7, 8, 21}, ListeSignale.Select(Function(s) s.Key_ID))
        Assert.Equal({"Bahnhof", "Stellwerk"}, ListeKamera.Select(Function(k) k.name))
        Assert.Equal(25.0F, ListeKamera3D.Single().SX)
        Assert.NotEmpty(ListeSignaleH)

        ' Each signal walks afresh: the second one's walk ends at an open track end and gets no
        ' point; the third one's point lies on track 2 of its own system, 2000 below the rails.
        ListeSignale = New List(Of Daten_Signal) From {Signal(1, 1, 1, 800), Signal(2, 1, 3, 200), Signal(3, 2, 1, 1000)}
        ' The list is emptied so that only the two walks below add to it.
        ListeSignaleH.Clear()
        ' HSignal(1) walks signals 1 and 2, which lie in system 1. HSignal(2) walks signal 3,
        ' which lies in system 2. Only 1 and 3 end with a point.
        F.HSignal(1)
        F.HSignal(2)
        Assert.Equal({1, 3}, ListeSignaleH.Select(Function(s) s.Key_ID))
        ' Item 1 is signal 3's point. The SY value is the failure message, so a failed run shows
        ' the height it got.
        Assert.True(ListeSignaleH(1).SY > 10, ListeSignaleH(1).SY.ToString())
    End Sub

    Private Function Signal(Key As Integer, System As Integer, Gleis As Integer, Position As Single) As Daten_Signal
        ' All three test signals share ParaOderAnti 1 and wirkungsdistanz 1500, so the walks
        ' differ only in system, track and position.
        Return New Daten_Signal With {.Key_ID = Key, .GleisSystem = System, .GleisID = Gleis, .Position = Position, .ParaOderAnti = 1, .wirkungsdistanz = 1500}
    End Function

    ''' <summary>
    ''' Starts the program through its own entry point and prints the title of the message the
    ''' start shows; a start that goes through prints GESTARTET once its window is closed.
    ''' </summary>
    Public Sub Start_Fehler()
        ' The answer is set before the entry point runs. Invoke only returns once the program's
        ' window is closed, and the start's message shows inside that call.
        Bestaetigen(DialogResult.OK)
        ' The entry point takes one string array, so an empty array is passed as its arguments.
        GetType(MelbeTec.Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        Console.WriteLine("GESTARTET")
    End Sub

#End Region

#Region "Kacheln bearbeiten"

    Public Sub Neues_Stellpult()
        Starten()
        ' A size that is no number shows a message and builds nothing; 6 x 4 then builds.
        Antworten(Sub(Neu)
                      Dim N = DirectCast(Neu, frm_Neu)
                      N.txt_Spalten.Text = "sechs"
                      Bestaetigen(DialogResult.OK)
                      N.btn_ok.PerformClick()
                      ' After the rejected size the old 50-tile board is still there.
                      Assert.Equal(50, F.Panel2.Controls.Count)
                      N.txt_Spalten.Text = "6"
                      N.txt_Reihen.Text = "4"
                      ' The third radio button picks the tram layer, which the checks after the
                      ' dialog compare with LayerWas and text 137.
                      N.RadioButton3.Checked = True
                      N.btn_ok.PerformClick()
                  End Sub)
        F.IC_Neu.PerformClick()
        ' 6 columns times 4 rows gives 24 panels, and the old 50 are gone.
        Assert.Equal(24, F.Panel2.Controls.Count)
        Assert.Equal({6, 4}, {AnzahlSpalten, AnzahlZeilen})
        Assert.Equal(ClsStructTELLAVEL_ID.enm_Layer.Tramways, CType(LayerWas, ClsStructTELLAVEL_ID.enm_Layer))
        Assert.Equal(ListeTexte(137), F.txt_Layer.Text)
    End Sub

    Public Sub Kachel_waehlen_und_markieren()
        Starten()
        Druecken(Kachel(3, 2))
        Assert.Equal({3, 2}, {AktuellePositionX, AktuellePositionY})
        ' AliceBlue is the colour of the current tile. Silver is the colour of a tile that is
        ' neither current nor marked.
        Assert.Equal(Color.AliceBlue, Kachel(3, 2).BackColor)
        ' Selecting a tile is enough to enable both copying and pasting.
        Assert.True(F.IC_Kopieren.Enabled And F.mnu_Einfügen.Enabled)
        ' Shift marks red and keeps the current tile; once it is released a click selects again.
        Umschalt(True)
        Druecken(Kachel(5, 5))
        Assert.Equal(Color.Red, Kachel(5, 5).BackColor)
        Assert.Equal({3, 2}, {AktuellePositionX, AktuellePositionY})
        Umschalt(False)
        Druecken(Kachel(1, 4))
        Assert.Equal(Color.AliceBlue, Kachel(1, 4).BackColor)
        Assert.Equal(Color.Silver, Kachel(5, 5).BackColor)
        ' The right button opens the tile menu.
        Druecken(Kachel(4, 4), MouseButtons.Right)
        Assert.True(F.ctx_Menue_1.Visible)
        ' A right click also moves the current position to the clicked tile.
        Assert.Equal({4, 4}, {AktuellePositionX, AktuellePositionY})
    End Sub

    Public Sub Icons_setzen()
        Starten()
        Setzen(0, 1, 2, 2)
        Dim T = Kachel(2, 2).Tag
        Assert.Equal(1, T.ICON_1)
        Assert.Same(ListeBilder.First(Function(b) b.IconID = 1).Bild, T.IMG_1)
        ' LightPink is the colour of a tile whose icon still needs an assignment. The assignment
        ' jobs below turn it into Silver once tracks, an ID or a camera are assigned.
        Assert.Equal(Color.LightPink, T.FarbeHintergrund)
        Assert.True(PuzzleVeraendert)
        ' The signal goes into the slot marked in the info window, with that slot's image.
        IconWaehlen(2, 26)
        ' Slot 2 is chosen by hand, and the tab's click handler is called again so the palette
        ' works with that slot. The signal then lands in field ICON_3, with the slot's own image.
        _Info_Was_Sig = 2
        Global.MelbeTec.My.MyProject.Forms.frm_Elemente.TabControl1_Click(Nothing, Nothing)
        Druecken(Kachel(2, 2))
        Assert.Equal({1, 0, 26, 0}, {T.ICON_1, T.ICON_2, T.ICON_3, T.ICON_4})
        Assert.Same(ListeBilderSignale.First(Function(b) b.Name = "_26_20").Bild, T.IMG_3)
        Setzen(3, 36, 4, 1)
        ' An icon from tab 3 goes into field ICON_5 and becomes the tile's background image, not
        ' one of the four images.
        Assert.Equal(36, Kachel(4, 1).Tag.ICON_5)
        Assert.NotNull(Kachel(4, 1).BackgroundImage)
        ' A tab changed by keyboard changes the layer as a click does.
        Global.MelbeTec.My.MyProject.Forms.frm_Elemente.TabControl1.SelectedIndex = 1
        ' Tab index 1 gives layer 2, one more than the index.
        Assert.Equal(2, Layer)
    End Sub

    Public Sub Spalten_und_Zeilen()
        Starten()
        Setzen(0, 1, 3, 2)
        ' The icon sits at (3, 2), and the column is inserted from the selected tile (2, 2).
        ' Afterwards the icon has moved to column 4 and (3, 2) is empty.
        Druecken(Kachel(2, 2))
        F.mnu_Spalte.PerformClick()
        Assert.Equal(11, AnzahlSpalten)
        ' 11 columns times 5 rows gives 55 panels.
        Assert.Equal(55, F.Panel2.Controls.Count)
        Assert.Equal(1, Kachel(4, 2).Tag.ICON_1)
        Assert.Equal(0, Kachel(3, 2).Tag.ICON_1)
        Druecken(Kachel(3, 2))
        ' Deleting a column asks first, so the answer is prepared before the click.
        Bestaetigen()
        F.mnu_mS_Loeschen.PerformClick()
        Assert.Equal(10, AnzahlSpalten)
        Assert.Equal(1, Kachel(3, 2).Tag.ICON_1)
        ' After the delete the shifted tile must also be moved on screen, to the place
        ' PosBerechnen gives for column 3 and row 2.
        Assert.Equal(Kachel(3, 2).Location, New Point(F.PosBerechnen(3, GroesseX, 1), F.PosBerechnen(2, GroesseY, 1)))

        Druecken(Kachel(3, 1))
        F.mnu_Reihe.PerformClick()
        Assert.Equal(6, AnzahlZeilen)
        ' The row is inserted from (3, 1), so the icon moves down from row 2 to row 3. Deleting
        ' row 2 from tile (5, 2) moves it back.
        Assert.Equal(1, Kachel(3, 3).Tag.ICON_1)
        Druecken(Kachel(5, 2))
        Bestaetigen()
        F.mnu_mR_loeschen.PerformClick()
        Assert.Equal(5, AnzahlZeilen)
        Assert.Equal(1, Kachel(3, 2).Tag.ICON_1)
    End Sub

    Public Sub Zeilen_Minimum()
        Starten()
        Antworten(Sub(Neu)
                      DirectCast(Neu, frm_Neu).txt_Reihen.Text = "3"
                      DirectCast(Neu, frm_Neu).btn_ok.PerformClick()
                  End Sub)
        F.IC_Neu.PerformClick()
        Bestaetigen(DialogResult.OK)
        ' On a 3-row board the row delete answers with a message, which Bestaetigen(OK) confirms.
        ' 10 columns times 3 rows stay, so 30 panels.
        F.mnu_mR_loeschen.PerformClick()
        Assert.Equal(3, AnzahlZeilen)
        Assert.Equal(30, F.Panel2.Controls.Count)
    End Sub

    Public Sub Kopieren_und_Einfuegen()
        Starten()
        Setzen(0, 1, 1, 1)
        Druecken(Kachel(1, 1))
        F.mnu_Kopieren.PerformClick()
        Assert.True(EtwasKopiert)
        Druecken(Kachel(5, 3))
        F.mnu_Einfügen.PerformClick()
        Assert.Equal(1, Kachel(5, 3).Tag.ICON_1)
        ' The pasted tag takes the target's position and does not keep the source's (1, 1).
        Assert.Equal({5, 3}, {Kachel(5, 3).Tag.Position_X, Kachel(5, 3).Tag.Position_Y})
        Assert.Equal(1, Kachel(1, 1).Tag.ICON_1)
        ' Several marked tiles keep their places relative to the top left one.
        Setzen(1, 12, 2, 2)
        ' The flag is set straight, not through Umschalt. Copying clears it again, as the next
        ' check shows.
        _ShiftGedrueckt = True
        Druecken(Kachel(1, 1))
        Druecken(Kachel(2, 2))
        F.mnu_Kopieren.PerformClick()
        Assert.False(_ShiftGedrueckt)
        Druecken(Kachel(7, 4))
        F.mnu_Einfügen.PerformClick()
        ' The block is pasted with its top left tile (1, 1) at (7, 4), so every tile moves by +6
        ' columns and +3 rows, and (2, 2) lands at (8, 5).
        Assert.Equal({1, 12}, {Kachel(7, 4).Tag.ICON_1, Kachel(8, 5).Tag.ICON_1})
    End Sub

    Public Sub Ausschneiden_und_Loeschen()
        Starten()
        Setzen(0, 1, 2, 2)
        Druecken(Kachel(2, 2))
        F.mnu_Ausschneiden.PerformClick()
        Druecken(Kachel(6, 3))
        F.mnu_Einfügen.PerformClick()
        Assert.Equal(1, Kachel(6, 3).Tag.ICON_1)
        Assert.Equal(0, Kachel(2, 2).Tag.ICON_1)
        Assert.Equal(Color.Silver, Kachel(2, 2).Tag.FarbeHintergrund)
        ' A paste after a cut leaves nothing copied, unlike a paste after a copy.
        Assert.False(EtwasKopiert)
        ' Marked tiles keep their marks on a right-click, and the tile menu deletes them.
        Setzen(0, 1, 1, 1)
        Umschalt(True)
        Druecken(Kachel(6, 3))
        Druecken(Kachel(1, 1))
        Umschalt(False)
        Druecken(Kachel(6, 3), MouseButtons.Right)
        ' The delete from the tile menu asks first.
        Bestaetigen()
        F.ctx_Loeschen.PerformClick()
        Assert.Equal({0, 0}, {Kachel(6, 3).Tag.ICON_1, Kachel(1, 1).Tag.ICON_1})
        ' Both the icon number and its image are cleared.
        Assert.Null(Kachel(6, 3).Tag.IMG_1)
    End Sub

    Public Sub Zoomen()
        Starten()
        F.mnu_Vergroessern.PerformClick()
        Assert.Equal(2, ZoomStufe)
        ' At step 2 a tile is 79 pixels wide and tile (2, 2) sits at (80, 80). At step 1 a tile is
        ' 39 pixels wide.
        Assert.Equal(New Size(79, 79), Kachel(1, 1).Size)
        Assert.Equal(New Point(80, 80), Kachel(2, 2).Location)
        F.mnu_Vergroessern.PerformClick()
        F.mnu_Vergroessern.PerformClick()
        ' Three steps up from 1 end at 3, and three steps down from 3 end at 1, so the zoom step
        ' stays between 1 and 3.
        Assert.Equal(3, ZoomStufe)
        F.mnu_Verkleinern.PerformClick()
        F.mnu_Verkleinern.PerformClick()
        F.mnu_Verkleinern.PerformClick()
        Assert.Equal(1, ZoomStufe)
        Assert.Equal(New Size(39, 39), Kachel(1, 1).Size)
    End Sub

    Public Sub Tag_Wechseln_Regeln()
        Dim Alt As New Daten_Tag With {.Position_X = 4, .Position_Y = 3, .ICON_1 = 12, .TRACK_A = 7}
        ' The job needs no shown window and calls TAG_Wechseln on the form directly. Checked case
        ' by case: True, True moves (4, 3) right to (5, 3); True, False moves it left to (3, 3);
        ' False, True moves it down to (4, 4); False, False, True moves it up to (4, 2).
        Dim Rechts = F.TAG_Wechseln(Alt, True, True, False)
        Dim Links = F.TAG_Wechseln(Alt, True, False, False)
        Dim Unten = F.TAG_Wechseln(Alt, False, True, False)
        Dim Oben = F.TAG_Wechseln(Alt, False, False, True)
        Assert.Equal({5, 3, 3, 3, 4, 4, 4, 2}, {Rechts.Position_X, Rechts.Position_Y, Links.Position_X, Links.Position_Y,
                                                Unten.Position_X, Unten.Position_Y, Oben.Position_X, Oben.Position_Y})
        Assert.Equal({12, 7}, {Oben.ICON_1, Oben.TRACK_A})
        Assert.True(Oben.Veraendert)
        ' The result is a new tag that keeps the icon and track and is flagged Veraendert. The tag
        ' passed in keeps its position.
        Assert.Equal({4, 3}, {Alt.Position_X, Alt.Position_Y})
    End Sub

#End Region

#Region "Zuordnung"

    ''' <summary>
    ''' Fills the assignment dialog once it is open: tracks A to D (Was 1) and the choice below
    ''' them, then OK.
    ''' </summary>
    Private Sub Eingeben(Auswahl As String, ParamArray Gleise() As String)
        Antworten(Sub(Dialog)
                      Dim G = DirectCast(Dialog, frm_Gleisvergabe)
                      ' Prints the choices the dialog offers, joined by |, before anything is
                      ' filled in.
                      Console.WriteLine("ANGEBOTEN " & String.Join("|", G.cbo_Auswahl.Items.Cast(Of String)))
                      Dim Felder = {G.cbo_A, G.cbo_B, G.cbo_C, G.cbo_D}
                      ' Only as many fields are set as tracks were given. A fifth track would run
                      ' past the four fields and throw.
                      For i As Integer = 0 To Gleise.Length - 1
                          Felder(i).Text = Gleise(i)
                      Next
                      G.cbo_Auswahl.Text = Auswahl
                      G.btn_OK.PerformClick()
                  End Sub)
    End Sub

    Public Sub Gleise_zuordnen()
        Starten()
        Setzen(1, 12, 2, 2)
        Dim T = Kachel(2, 2).Tag
        ' "3 (2)" chooses switch 3, which lies on track 2. Zuordnen(2, 1) then opens the dialog
        ' that this handler fills.
        Eingeben("3 (2)", "1", "3", "4")
        Zuordnen(2, 1)
        Assert.Equal({1, 3, 4, 0, 3}, {T.TRACK_A, T.TRACK_B, T.TRACK_C, T.TRACK_D, T.Switch})
        ' Switch 3 lies on track 2, whose Fahrt is 3 and Abzweig 4.
        Assert.Equal({"B-", "A-"}, {T.SwitchSet_A, T.SwitchSet_B})
        Assert.Equal(Color.Silver, T.FarbeHintergrund)
        Dim Info = Global.MelbeTec.My.MyProject.Forms.frm_Info
        ' The info window lists tracks A to D joined by /, and on a second line W with the switch
        ' number.
        Assert.Equal("1/3/4/0" & vbCrLf & "W 3", Info.lbl_E1.Text)
        Assert.True(Info.Visible)
    End Sub

    Public Sub Signal_zuordnen()
        Starten()
        Setzen(2, 26, 3, 1)
        Assert.Equal(Color.LightPink, Kachel(3, 1).Tag.FarbeHintergrund)
        ' The chosen entry starts with the signal's ID, and 7 ends up in ID_2 of the tile.
        Eingeben("7 \Signale\Hauptsignal.3dm")
        Zuordnen(3, 2)
        Assert.Equal(7, Kachel(3, 1).Tag.ID_2)
        Assert.Equal(Color.Silver, Kachel(3, 1).Tag.FarbeHintergrund)
    End Sub

    Public Sub Kamera_zuordnen()
        Starten()
        Setzen(3, 36, 4, 4)
        Eingeben("Bahnhof")
        Zuordnen(4, 5)
        Assert.Equal("Bahnhof", Kachel(4, 4).Tag.KameraName)
        Assert.Equal("Bahnhof", Global.MelbeTec.My.MyProject.Forms.frm_Info.lbl_Kamera_Name.Text)
        Assert.Equal(Color.Silver, Kachel(4, 4).Tag.FarbeHintergrund)
    End Sub

    Public Sub Zuordnung_abbrechen()
        Starten()
        Setzen(0, 1, 2, 3)
        Antworten(Sub(Dialog)
                      DirectCast(Dialog, frm_Gleisvergabe).cbo_A.Text = "1"
                      ' Track A is typed in, but the dialog is cancelled, so the tile must stay
                      ' unassigned and pink.
                      DirectCast(Dialog, frm_Gleisvergabe).btn_Abbrechen.PerformClick()
                  End Sub)
        Zuordnen(1, 1)
        Assert.Equal(0, Kachel(2, 3).Tag.TRACK_A)
        Assert.Equal(Color.LightPink, Kachel(2, 3).Tag.FarbeHintergrund)
        ' After the cancel the module's Abgebrochen flag is False again.
        Assert.False(Abgebrochen)
    End Sub

    Public Sub Zuordnung_loeschen()
        Starten()
        Setzen(0, 1, 5, 2)
        ' Choice "0" with tracks 1 and 2 assigns a plain track without a switch.
        Eingeben("0", "1", "2")
        Zuordnen(1, 1)
        Assert.Equal(Color.Silver, Kachel(5, 2).Tag.FarbeHintergrund)
        ' The flag is cleared first, so the check after the delete proves that the delete itself
        ' marked the board as changed.
        PuzzleVeraendert = False
        F.mnu_Zuordnung_loeschen.PerformClick()
        Assert.Equal({0, 0}, {Kachel(5, 2).Tag.TRACK_A, Kachel(5, 2).Tag.TRACK_B})
        Assert.Equal(Color.LightPink, Kachel(5, 2).Tag.FarbeHintergrund)
        Assert.True(PuzzleVeraendert)
        ' An end-of-track tile keeps its ID in ID_2 and its icon in field 5.
        Setzen(3, 1001, 3, 2)
        Eingeben("21")
        Zuordnen(4, 5)
        Assert.Equal(Color.Silver, Kachel(3, 2).Tag.FarbeHintergrund)
        F.mnu_Zuordnung_loeschen.PerformClick()
        Assert.Equal(0, Kachel(3, 2).Tag.ID_2)
        Assert.Equal(Color.LightPink, Kachel(3, 2).Tag.FarbeHintergrund)
    End Sub

    Public Sub Zuordnung_Regeln()
        Starten()
        Dim Gleis As New Daten_Tag With {.ICON_1 = 1, .TRACK_A = 5}
        ' A track icon with only TRACK_A is incomplete. TRACK_B completes it.
        Assert.False(F.Komplett_Zugeordnet(Gleis, True, 0))
        Gleis.TRACK_B = 6
        Assert.True(F.Komplett_Zugeordnet(Gleis, True, 0))
        Dim Weiche As New Daten_Tag With {.ICON_1 = 12, .TRACK_A = 1, .TRACK_B = 3, .TRACK_C = 4}
        ' The switch icon 12 with three tracks still needs its switch number.
        Assert.False(F.Komplett_Zugeordnet(Weiche, True, 0))
        Weiche.Switch = 3
        Assert.True(F.Komplett_Zugeordnet(Weiche, True, 0))
        Dim Signal As New Daten_Tag With {.ICON_3 = 26}
        Assert.False(F.Komplett_Zugeordnet(Signal, False, 2))
        Signal.ID_3 = 7
        Assert.True(F.Komplett_Zugeordnet(Signal, False, 2))
        ' The signal in field 3 is complete only when it is asked about as slot 2. Asked about as
        ' slot 1 it is not.
        Assert.False(F.Komplett_Zugeordnet(Signal, False, 1))
        Assert.False(F.Komplett_Zugeordnet(New Daten_Tag, True, 0))
        Assert.True(F.Komplett_Zugeordnet(New Daten_Tag With {.ICON_5 = 36, .KameraName = "Bahnhof"}, False, 4))
        ' Icon 1000 counts as complete with an ID_2 but not with a camera name, while the camera
        ' icon 36 needs the name.
        Assert.False(F.Komplett_Zugeordnet(New Daten_Tag With {.ICON_5 = 1000, .KameraName = "Bahnhof"}, False, 4))
        Assert.True(F.Komplett_Zugeordnet(New Daten_Tag With {.ICON_5 = 1000, .ID_2 = 21}, False, 4))

        ' Switch sets: the order of the chosen tracks decides, icons 24/25 follow Verdreht.
        Assert.Equal({"-C", "-B", "", ""}, F.SwitchSetZuordnen(40, False, 3, 1, 3, 4, 0))
        Assert.Equal({"-B", "-C", "", ""}, F.SwitchSetZuordnen(40, False, 3, 1, 4, 3, 0))
        ' With track 5 in place of 3, the tracks do not match switch 3, so all four entries stay
        ' empty.
        Assert.Equal({"", "", "", ""}, F.SwitchSetZuordnen(40, False, 3, 1, 5, 4, 0))
        Assert.Equal({"BC", "BD", "AD", "AC"}, F.SwitchSetZuordnen(24, False, 3, 0, 0, 0, 0))
        Assert.Equal({"AD", "BD", "BC", "AC"}, F.SwitchSetZuordnen(25, True, 3, 0, 0, 0, 0))
        Verdreht = True
        ' Verdreht is a module flag that stays set. With it, icon 24 with True gives the same
        ' order as icon 25 with True.
        Assert.Equal({"AD", "BD", "BC", "AC"}, F.SwitchSetZuordnen(24, True, 3, 0, 0, 0, 0))
        ' An unknown switch number gives an empty array, not four empty entries.
        Assert.Empty(F.SwitchSetZuordnen(40, False, 99, 1, 3, 4, 0))
    End Sub

    ''' <summary>
    ''' The switch preview (frm_Tauschen): the selected piece runs from (5, 0) to (15, 0), the piece
    ''' after it goes on from its end, first straight down, then as a quarter arc. Each is drawn
    ''' from the shifted end of the first, which lies at pixel (390, 350).
    ''' </summary>
    Public Sub Weiche_zeichnen()
        Starten()
        ' The selected piece 99 ends at connection 91, and Folge starts at 91, which makes Folge
        ' the piece after it. Temp_SGID selects 99.
        Liste_Gleise.Add(New Daten_Gleis With {.Key_ID = 99, .Fahrt = 91, .Gerade = True, .SX = 5, .ZX = 15})
        Dim Folge As New Daten_Gleis With {.Anfang = 91, .Gerade = True, .SX = 15, .ZX = 15, .ZY = 10}
        Liste_Gleise.Add(Folge)
        Temp_SGID = 99
        Dim Farben As New List(Of Integer)
        Antworten(Sub(T)
                      Dim P = DirectCast(T, frm_Tauschen).Panel1
                      ' The first point is read while Folge is straight and the second after it
                      ' became the arc. The With below runs at the end of each pass, so the second
                      ' pass sets the same values again.
                      For Each Punkt In {New Point(390, 370), New Point(418, 362)}
                          ' Refresh and DoEvents let the panel repaint before the screen is
                          ' copied.
                          P.Refresh()
                          Application.DoEvents()
                          Using Bild As New Bitmap(P.Width, P.Height), G = Graphics.FromImage(Bild)
                              ' CopyFromScreen reads what is on the screen, so the dialog must be
                              ' shown and not covered when the pixel is read.
                              G.CopyFromScreen(P.PointToScreen(Point.Empty), Point.Empty, Bild.Size)
                              Farben.Add(Bild.GetPixel(Punkt.X, Punkt.Y).ToArgb())
                          End Using
                          ' The arc: a circle of radius 10 around (15, 10), from its top a quarter clockwise.
                          With Folge
                              .Gerade = False : .RE_L = 5 : .RE_T = 0 : .RE_W = 20 : .RE_H = 20 : .Startwinkel = 270 : .Endwinkel = 90
                          End With
                      Next
                      ' Closing ends the ShowDialog call below, and only then are the colours
                      ' checked.
                      T.Close()
                  End Sub)
        Global.MelbeTec.My.MyProject.Forms.frm_Tauschen.ShowDialog()
        Assert.Equal({Color.Red.ToArgb(), Color.Red.ToArgb()}, Farben)
    End Sub

#End Region

#Region "Speichern, Öffnen, Beenden"

    ''' <summary>
    ''' Path.Combine throws when EEP_HOME is not set.
    ''' </summary>
    Private ReadOnly Datei As String = Path.Combine(Environment.GetEnvironmentVariable("EEP_HOME"), "TELLAVEL", "Test.ini")

    ''' <summary>
    ''' A track tile with tracks and switch, a signal, the gap tile with a camera and an
    ''' end-of-track tile with its ID, placed with the program's handlers.
    ''' </summary>
    Private Sub Stellpult_bauen()
        Setzen(1, 12, 1, 1)
        ' The tracks, switch and switch set are written straight into the tag instead of going
        ' through the assignment dialog.
        With Kachel(1, 1).Tag
            .TRACK_A = 1 : .TRACK_B = 3 : .TRACK_C = 4 : .Switch = 3 : .SwitchSet_A = "B-" : .SwitchSet_B = "A-"
        End With
        ' The signal goes onto the same tile (1, 1) as the switch, so that tile carries icons 12
        ' and 26.
        Setzen(2, 26, 1, 1)
        Kachel(1, 1).Tag.ID_2 = 7
        Setzen(3, 36, 2, 1)
        Kachel(2, 1).Tag.KameraName = "Bahnhof"
        ' The end-of-track icon 1001 is written to the file as 38 in the second icon place
        ' ("Icons=0,38,0,0") and comes back as ICON_5 1001 when the file is opened.
        Setzen(3, 1001, 3, 2)
        Kachel(3, 2).Tag.ID_2 = 21
    End Sub

    Public Sub Speichern_und_Oeffnen()
        Starten()
        Stellpult_bauen()
        ' An old file is removed so the checks see only this save.
        If File.Exists(Datei) Then File.Delete(Datei)
        AnlagenNameInklPfad = Datei
        F.mnu_Speichern.PerformClick()
        Assert.False(PuzzleVeraendert)
        Assert.Equal("MelbeTec - RESOURCEN/ANLAGEN/DEMO.ANL3 - Test.ini", F.Text)
        Dim Text = File.ReadAllText(Datei)
        For Each Zeile In {"[TELLAVEL]", "Size=10,5", "Layer=1", "[1,1]", "Icons=12,26,0,0", "TracksA=1", "TracksC=4",
                           "Signals=7,0,0", "Switch=3", "SwitchSet=B-,A-,,", "[2,1]", "Icons=36,0,0,0", "Camera=Bahnhof",
                           "[3,2]", "Icons=0,38,0,0", "Signals=21,0,0"}
            ' Each entry is checked with its CRLF, so it must stand as a whole line, not as part
            ' of a longer one.
            Assert.Contains(Zeile & vbCrLf, Text)
        Next
        ' Empty tiles such as (5, 5) get no section.
        Assert.DoesNotContain("[5,5]", Text)

        ' The file to open is chosen before the menu click that asks for it.
        DateiWaehlen(Datei)
        F.mnu_Oeffnen.PerformClick()
        Dim T1 = Kachel(1, 1).Tag, T2 = Kachel(2, 1).Tag, T3 = Kachel(3, 2).Tag
        Assert.Equal({12, 26, 1, 3, 4, 3, 7}, {T1.ICON_1, T1.ICON_2, T1.TRACK_A, T1.TRACK_B, T1.TRACK_C, T1.Switch, T1.ID_2})
        Assert.Equal({"B-", "A-"}, {T1.SwitchSet_A, T1.SwitchSet_B})
        Assert.Equal(36, T2.ICON_5)
        Assert.Equal("Bahnhof", T2.KameraName)
        Assert.Equal({1001, 21}, {T3.ICON_5, T3.ID_2})
        Assert.Equal(Color.Silver, T1.FarbeHintergrund)
        ' Opening builds the saved 10 x 5 board again.
        Assert.Equal(50, F.Panel2.Controls.Count)
    End Sub

    ''' <summary>
    ''' Exit with changes asks (message 8) and saves on Yes; the program ends inside. Closing the
    ''' main window (_Fenster) asks the same way.
    ''' </summary>
    Private Sub Beenden(Antwort As DialogResult, Optional Fenster As Boolean = False)
        Starten()
        ' Placing an icon leaves unsaved changes, so exit asks.
        Setzen(0, 1, 2, 2)
        AnlagenNameInklPfad = Datei
        Bestaetigen(Antwort)
        If Fenster Then F.Close() Else F.mnu_Beenden.PerformClick()
    End Sub

    Public Sub Beenden_Ja()
        Beenden(DialogResult.Yes)
    End Sub

    Public Sub Beenden_Nein()
        Beenden(DialogResult.No)
    End Sub

    Public Sub Schliessen_Ja()
        Beenden(DialogResult.Yes, True)
    End Sub

    ''' <summary>
    ''' Help hands Stellpult.chm from the program folder to the desktop's opener, here an xdg-open
    ''' put first on PATH that records its argument.
    ''' </summary>
    Public Sub Hilfe()
        ' A fresh folder per run keeps the recorded argument from an earlier run out of the check.
        Dim Ordner = Path.Combine(Path.GetTempPath(), "mt_" & Guid.NewGuid().ToString("N"))
        Dim Argument = Path.Combine(Ordner, "Argument")
        Dim Oeffner = TracksElementTests.Modell(Ordner, "xdg-open", "#!/bin/sh", "echo ""$1"" > """ & Argument & """")
        ' The script must be executable to be started from PATH.
        Diagnostics.Process.Start("chmod", "+x """ & Oeffner & """").WaitForExit()
        ' The folder is put first, with the Unix separator ":", so this xdg-open is found before
        ' any other.
        Environment.SetEnvironmentVariable("PATH", Ordner & ":" & Environment.GetEnvironmentVariable("PATH"))
        Starten()
        F.mnu_Hilfe.PerformClick()
        ' The opener runs on its own, so the job waits up to 50 times 100 ms. The trailing line
        ' feed from echo shows that the whole argument has been written.
        For i = 1 To 50
            If File.Exists(Argument) AndAlso File.ReadAllText(Argument).EndsWith(vbLf) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Path.Combine(Application.StartupPath, "Stellpult.chm") & vbLf, File.ReadAllText(Argument))
    End Sub

#End Region

End Module
