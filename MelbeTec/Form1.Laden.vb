' Sets up the main form when it loads: it puts localized texts on the UI, reads the start data,
' gets the toolbar images, style names and the layout file, and builds the tile grid. Control runs
' in one fixed order. The text list comes first, because every caption and error dialog reads from
' it. The split start string gives the base folder, the resource folder and the layout file path,
' and the later steps depend on all three. The recalculation passes fill shared module-level lists
' (connections, cameras, tracks), and each pass works on the list the one before it left. The grid
' size comes from the layout's extent and density. `_StartPhase` and `Startmodus` mark the startup
' phase so other handlers can tell when it is running.
Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports MelbeTec.Module1
Imports System.Threading.Thread
Imports MyFunc
Imports Builder
Imports Tracks


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Sprache festlegen
        ListeTexte.Clear()
        ' Every caption, tooltip and message box below indexes into this list by position. The
        ' language file must therefore hold an entry at each index used here, up to 148. The menu
        ' item, context item and toolbar icon for one action share the same index, so they always
        ' show the same text.
        ListeTexte = BU.Language_Datei_Lesen(Application.StartupPath & "\MelbeTec.lng")


        EEPVersion = ListeTexte(145)

        'Menüführung 
        mnu_Datei.Text = ListeTexte(17)
        mnu_Neu.Text = ListeTexte(18)
        mnu_Neu.ToolTipText = ListeTexte(19)
        IC_Neu.ToolTipText = ListeTexte(19)

        mnu_Oeffnen.Text = ListeTexte(20)
        mnu_Oeffnen.ToolTipText = ListeTexte(21)
        IC_Oeffnen.ToolTipText = ListeTexte(21)

        mnu_Speichern.Text = ListeTexte(22)
        mnu_Speichern.ToolTipText = ListeTexte(23)
        IC_Speichern.ToolTipText = ListeTexte(23)

        mnu_SpeichernUnter.Text = ListeTexte(24)
        mnu_SpeichernUnter.ToolTipText = ListeTexte(25)
        IC_SpeichernUnter.ToolTipText = ListeTexte(25)

        mnu_Beenden.Text = ListeTexte(26)
        mnu_Beenden.ToolTipText = ListeTexte(27)

        mnu_Bearbeiten.Text = ListeTexte(28)
        mnu_Ausschneiden.Text = ListeTexte(29)
        mnu_Ausschneiden.ToolTipText = ListeTexte(30)
        ctx_Ausschneiden.Text = ListeTexte(29)
        ctx_Ausschneiden.ToolTipText = ListeTexte(30)
        IC_Ausschneiden.ToolTipText = ListeTexte(30)

        mnu_Kopieren.Text = ListeTexte(31)
        mnu_Kopieren.ToolTipText = ListeTexte(32)
        ctx_Kopieren.Text = ListeTexte(31)
        ctx_Kopieren.ToolTipText = ListeTexte(32)
        IC_Kopieren.ToolTipText = ListeTexte(32)

        mnu_Einfügen.Text = ListeTexte(33)
        mnu_Einfügen.ToolTipText = ListeTexte(34)
        ctx_Einfuegen.Text = ListeTexte(33)
        ctx_Einfuegen.ToolTipText = ListeTexte(34)
        Ic_Einfuegen.ToolTipText = ListeTexte(34)

        mnu_Loeschen.Text = ListeTexte(35)
        mnu_Loeschen.ToolTipText = ListeTexte(36)
        ctx_Loeschen.Text = ListeTexte(35)
        ctx_Loeschen.ToolTipText = ListeTexte(36)
        IC_Loeschen.ToolTipText = ListeTexte(36)


        mnu_Spalte.Text = ListeTexte(37)
        mnu_Spalte.ToolTipText = ListeTexte(38)
        ctx_SpalteHinzu.Text = ListeTexte(37)
        ctx_SpalteHinzu.ToolTipText = ListeTexte(38)
        IC_mS_hinzu.ToolTipText = ListeTexte(38)

        mnu_mS_Loeschen.Text = ListeTexte(39)
        mnu_mS_Loeschen.ToolTipText = ListeTexte(40)
        ctx_mS_Loeschen.Text = ListeTexte(39)
        ctx_mS_Loeschen.ToolTipText = ListeTexte(40)
        IC_mS_Loeschen.ToolTipText = ListeTexte(40)

        mnu_Reihe.Text = ListeTexte(41)
        mnu_Reihe.ToolTipText = ListeTexte(42)
        ctx_ZeileHinzu.Text = ListeTexte(41)
        ctx_ZeileHinzu.ToolTipText = ListeTexte(42)
        IC_mR_hinzu.ToolTipText = ListeTexte(42)

        mnu_mR_loeschen.Text = ListeTexte(43)
        mnu_mR_loeschen.ToolTipText = ListeTexte(44)
        ctx_mR_Loeschen.Text = ListeTexte(43)
        ctx_mR_Loeschen.ToolTipText = ListeTexte(44)
        IC_mR_Loeschen.ToolTipText = ListeTexte(44)

        mnu_Ansicht.Text = ListeTexte(45)
        mnu_Vergroessern.Text = ListeTexte(46)
        mnu_Vergroessern.ToolTipText = ListeTexte(47)
        IC_Vergroessern.ToolTipText = ListeTexte(47)
        mnu_Verkleinern.Text = ListeTexte(48)
        mnu_Verkleinern.ToolTipText = ListeTexte(49)
        IC_Verkleinern.ToolTipText = ListeTexte(49)

        mnu_Hilfe_Oben.Text = ListeTexte(50)
        mnu_Hilfe.Text = ListeTexte(50)

        ctx_Zuweisung.Text = ListeTexte(132)

        mnu_Zuordnung_loeschen.Text = ListeTexte(132)

        'ToolTip 
        txt_Status.ToolTipText = ListeTexte(133)
        txt_Gesamt.ToolTipText = ListeTexte(134)
        txt_Layer.Text = ListeTexte(135)
        txt_Layer.ToolTipText = ListeTexte(142)

        ' Stays True through all the loading below and is reset only after the helper forms are
        ' shown and `btn_Ohne_Click` has run.
        _StartPhase = True

        Dim neuDaten_Start As Daten_Start = MF.StartNeu(EEPVersion)

        ' The start data is one string cut at "--##--". Element 0 is used as the base folder,
        ' element 1 as the resource folder, and element 5 as the layout file path. A result with
        ' only one element falls through to the Else branch, which shows an error and ends the
        ' process.
        Dim Start() As String = Split(MF.Starten(EEPVersion), "--##--")
        If Start.Count > 1 Then
            Dim Gestartet As Boolean = MF.IstEEPgestartet(EEPVersion)
            If Not Gestartet Then
                MsgBox(ListeTexte(148), MsgBoxStyle.Critical, ListeTexte(127))
                ' `End` ends the whole process right away. None of the code after it runs,
                ' including the later use of `Start`.
                Me.Dispose()
                End
            End If
            If EEPVersion = 12 Then
                ' With EEPVersion 12, disposing the fourth tab page (index 3) takes it out of
                ' `frm_Elements`' tab control. Tab indexes after it move down by one.
                frm_Elemente.TabControl1.TabPages(3).Dispose()
            End If
            ' The title uses only the file name after the last backslash. For example,
            ' "C:\a\b\Plan.anl" gives "Plan.anl". The path is upper-cased only after this line, so
            ' the title keeps its original case.
            ProgrammUeberschrift = ListeTexte(125) & " - " & Mid(Start(5), InStrRev(Start(5), "\") + 1)
            Me.Text = ProgrammUeberschrift
            Start(5) = UCase(Start(5))
            EEPPfad = Start(0)
            EEPAnlagenPfad = Start(1) & "\Anlagen\"
            EEPGBSPfad = Start(0) & "\TELLAVEL\"

            ' Each strip is cut into 24x24 tiles from left to right, so tile Nr starts at x =
            ' (Nr-1)*24. Tile 6 is at x=120. Every tile goes into `LST_Bilder`, but only tiles 6
            ' and 7 of this strip go on buttons. The same tile is shared by this form's zoom
            ' buttons and the ones on `frm_Gleisvergabe`.
            Dim Toolbild As Bitmap = DirectCast(Image.FromFile(Start(0) & "/Tool/Toolbar2d_h.bmp"), Bitmap)
            Dim Xpos As Integer = 0
            For Nr As Integer = 1 To 7
                Dim Bereich As New Rectangle(Xpos, 0, 24, 24)
                Dim Ausschnitt As Bitmap = CopyBitmap(Toolbild, Bereich)
                LST_Bilder.Add(Ausschnitt)
                Xpos += 24
                If Nr = 6 Then
                    IC_Vergroessern.AutoSize = False
                    IC_Vergroessern.DisplayStyle = ToolStripItemDisplayStyle.Image
                    ' The button is fixed at 32x32 and image scaling is off. The 24-pixel tile is
                    ' therefore drawn at its own size inside the larger button.
                    IC_Vergroessern.Size = New Point(32, 32)
                    IC_Vergroessern.Image = Ausschnitt
                    IC_Vergroessern.ImageScaling = ToolStripItemImageScaling.None
                    frm_Gleisvergabe.IC_vergroessern.AutoSize = False
                    frm_Gleisvergabe.IC_vergroessern.DisplayStyle = ToolStripItemDisplayStyle.Image
                    frm_Gleisvergabe.IC_vergroessern.Size = New Point(32, 32)
                    frm_Gleisvergabe.IC_vergroessern.Image = Ausschnitt
                    frm_Gleisvergabe.IC_vergroessern.ImageScaling = ToolStripItemImageScaling.None
                End If
                If Nr = 7 Then
                    IC_Verkleinern.AutoSize = False
                    IC_Verkleinern.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_Verkleinern.Size = New Point(32, 32)
                    IC_Verkleinern.Image = Ausschnitt
                    IC_Verkleinern.ImageScaling = ToolStripItemImageScaling.None
                    frm_Gleisvergabe.IC_verkleinern.AutoSize = False
                    frm_Gleisvergabe.IC_verkleinern.DisplayStyle = ToolStripItemDisplayStyle.Image
                    frm_Gleisvergabe.IC_verkleinern.Size = New Point(32, 32)
                    frm_Gleisvergabe.IC_verkleinern.Image = Ausschnitt
                    frm_Gleisvergabe.IC_verkleinern.ImageScaling = ToolStripItemImageScaling.None
                End If
            Next

            ' The strip is disposed only after the loop has cut all tiles from it. The variable is
            ' then reused for the next strip.
            Toolbild.Dispose()
            Toolbild = DirectCast(Image.FromFile(Start(0) & "/Tool/Menuebarc.bmp"), Bitmap)
            Xpos = 0
            ' The four tiles of this strip map in order to New, Open, Save and Save As.
            For Nr As Integer = 1 To 4
                Dim Bereich As New Rectangle(Xpos, 0, 24, 24)
                Dim Ausschnitt As Bitmap = CopyBitmap(Toolbild, Bereich)
                LST_Bilder.Add(Ausschnitt)
                Xpos += 24
                If Nr = 1 Then
                    IC_Neu.AutoSize = False
                    IC_Neu.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_Neu.Size = New Point(32, 32)
                    IC_Neu.Image = Ausschnitt
                    IC_Neu.ImageScaling = ToolStripItemImageScaling.None
                End If
                If Nr = 2 Then
                    IC_Oeffnen.AutoSize = False
                    IC_Oeffnen.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_Oeffnen.Size = New Point(32, 32)
                    IC_Oeffnen.Image = Ausschnitt
                    IC_Oeffnen.ImageScaling = ToolStripItemImageScaling.None
                End If
                If Nr = 3 Then
                    IC_Speichern.AutoSize = False
                    IC_Speichern.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_Speichern.Size = New Point(32, 32)
                    IC_Speichern.Image = Ausschnitt
                    IC_Speichern.ImageScaling = ToolStripItemImageScaling.None
                End If
                If Nr = 4 Then
                    IC_SpeichernUnter.AutoSize = False
                    IC_SpeichernUnter.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_SpeichernUnter.Size = New Point(32, 32)
                    IC_SpeichernUnter.Image = Ausschnitt
                    IC_SpeichernUnter.ImageScaling = ToolStripItemImageScaling.None
                End If
            Next

            Toolbild.Dispose()
            Toolbild = DirectCast(Image.FromFile(Start(0) & "/Tool/Toolbar3d_h.bmp"), Bitmap)
            Xpos = 0
            ' This loop has a single pass, so only the first 24x24 tile of the 3D strip is used,
            ' for the tracks button.
            For Nr As Integer = 1 To 1
                Dim Bereich As New Rectangle(Xpos, 0, 24, 24)
                Dim Ausschnitt As Bitmap = CopyBitmap(Toolbild, Bereich)
                LST_Bilder.Add(Ausschnitt)
                Xpos += 24
                If Nr = 1 Then
                    IC_Gleise.AutoSize = False
                    IC_Gleise.DisplayStyle = ToolStripItemDisplayStyle.Image
                    IC_Gleise.Size = New Point(32, 32)
                    IC_Gleise.Image = Ausschnitt
                    IC_Gleise.ImageScaling = ToolStripItemImageScaling.None
                End If
            Next
            Toolbild.Dispose()
        Else
            MsgBox(ListeTexte(15), MsgBoxStyle.Critical, ListeTexte(3))
            Me.Dispose()
            End
        End If
        EEPResPfad = Start(1)

        Dim db As New SQLite.SQLiteConnection
        Dim dc As New SQLite.SQLiteCommand
        ' The database is opened from the resource folder (`Start(1)`). It is closed after the
        ' reader loop, before the layout file is loaded.
        db.ConnectionString = "Data Source=" & Start(1) & "/categories/Models.db" & ";  Version=3; utf8encoding = True"
        db.Open()
        dc = db.CreateCommand

        ' LIKE with no wildcard matches only a `dwGrp` value equal to '9'. Each matching row
        ' becomes one style entry.
        dc.CommandText = "SELECT * FROM Models WHERE dwGrp LIKE '9';"
        Dim dr As SQLiteDataReader


        dr = dc.ExecuteReader()
        Dim Dsti As Daten_Stile
        While dr.Read()
            Dsti = New Daten_Stile
            ' Columns are read by position, so the name must stay at column 1 and the TELLAVEL name at
            ' column 2.
            Dsti.Name = dr.Item(1)
            ' The TELLAVEL name is stored upper-case, so later comparisons with it do not depend
            ' on the case in the database.
            Dsti.gsbName = UCase(dr.Item(2))
            ListeStile.Add(Dsti)
        End While
        db.Close()


        ' An empty layout path ends the program with an information message. A path that is set
        ' but not on disk ends it with a critical error at the next check.
        If Start(5) = "" Then
            MsgBox(ListeTexte(124), MsgBoxStyle.Information, ListeTexte(3))
            Me.Dispose()
            End
        Else
            ' `Invalidate` followed by `DoEvents` lets the form repaint and show the message
            ' before the long calculations below block the UI thread.
            Me.Invalidate()
            Application.DoEvents()

            frm_Gleisvergabe.MeldungAufrufen(ListeTexte(16), 3000, False)
            Application.DoEvents()
        End If
        If File.Exists(Start(5)) = False Then
            MsgBox(ListeTexte(126), MsgBoxStyle.Critical, ListeTexte(127))
            Me.Dispose()
            End
        End If
        ' The layout XML is loaded once into `xlDatei`. Every pass, the camera readers and the
        ' size calculation below read from this element.
        xlDatei = XElement.Load(Start(5))

        ' The Current array starts as a separate copy, so stepping it leaves the Fest arrays as the
        ' fixed starting colors.
        Dim Gleis_Diesel_Fest = {0, 100, 100}
        Dim Gleise_Diesel_Fest = {0, 110, 150}

        Dim Gleis_Diesel_Current = {Gleis_Diesel_Fest(0), Gleis_Diesel_Fest(1), Gleis_Diesel_Fest(2)}
        Liste_Verbindungen.Clear()

        ' `Parallel.Invoke` returns only after its action has finished. Each call here holds one
        ' action, so the steps run strictly one after another. Every pass follows the same
        ' pattern: recalculate one element kind, read the properties again, evaluate the
        ' connections for pass number 0 to 3, then empty `Liste_Verbindungen` so the next pass
        ' starts with no connections.
        Parallel.Invoke(
            Sub()
                RasterNeuBerechnen()
            End Sub)
        Parallel.Invoke(
            Sub()
                MODULE1.Properties_einlesen()
            End Sub)

        GleisVerbindungenAuswerten(0)
        Liste_Verbindungen.Clear()

        Parallel.Invoke(
            Sub()
                SignalNeuBerechnen()
            End Sub)
        Parallel.Invoke(
            Sub()
                MODULE1.Properties_einlesen()
            End Sub)

        GleisVerbindungenAuswerten(1)
        Liste_Verbindungen.Clear()

        Parallel.Invoke(
            Sub()
                KameraNeuBerechnen()
            End Sub)
        Parallel.Invoke(
            Sub()
                MODULE1.Properties_einlesen()
            End Sub)

        GleisVerbindungenAuswerten(2)
        Liste_Verbindungen.Clear()

        Parallel.Invoke(
            Sub()
                Weichen3DNeuBerechnen()
            End Sub)
        Parallel.Invoke(
            Sub()
                MODULE1.Properties_einlesen()
            End Sub)

        GleisVerbindungenAuswerten(3)

        ' The color is handed from camera to camera. Each camera gets the value stepped from the
        ' one before. The stepping goes on into the 3D camera loop instead of starting over, so 2D
        ' and 3D cameras get different colors.
        For z = 0 To MT._Kamera_Zaehlen(xlDatei) - 1
            Gleis_Diesel_Current = MT.FarbWerteErmitteln(Gleis_Diesel_Current, Gleis_Diesel_Fest, Gleise_Diesel_Fest)
            ListeKamera.Add(MT._Kamera_Lesen(xlDatei, z, Gleis_Diesel_Current(0), Gleis_Diesel_Current(1), Gleis_Diesel_Current(2)))
        Next
        For z = 0 To MT._3D_Kamera_Zaehlen(xlDatei) - 1

            Gleis_Diesel_Current = MT.FarbWerteErmitteln(Gleis_Diesel_Current, Gleis_Diesel_Fest, Gleise_Diesel_Fest)

            ' 3D cameras also get `Liste_Gleise`, which must already be filled when this loop
            ' runs.
            ListeKamera3D.Add(MT._3D_Kamera_Lesen(xlDatei, z, Gleis_Diesel_Current(0), Gleis_Diesel_Current(1), Gleis_Diesel_Current(2), Liste_Gleise))
        Next
        ' Called for 1 to 4 in this order, after all cameras have been read.
        HSignal(1)
        HSignal(2)
        HSignal(3)
        HSignal(4)
        Dim Komma As Char

        ' Formatting 0 as "0.0" in the current culture yields "0.0" or "0,0". Character 1 is
        ' therefore the culture's decimal separator.
        Komma = String.Format("{0:0.0}", 0).Chars(1)


        Breite = CInt(xlDatei.<Schandlaft>.@extX)
        Laenge = CInt(xlDatei.<Schandlaft>.@extY)


        ' The `dichte` attribute is written with a dot. Swapping in the culture's separator lets
        ' the implicit string-to-number conversion parse it. For example, with `dichte`="0.5" and
        ' `extX`=10000, the result is 10000 / 0.5 / 100 = 200.
        Breite = Breite / Replace(xlDatei.<Schandlaft>.@dichte, ".", Komma) / 100
        Laenge = Laenge / Replace(xlDatei.<Schandlaft>.@dichte, ".", Komma) / 100

        ' With `dichte` 0.5, `Knoten` becomes 0.5 * 100000 = 50000.
        Knoten = Replace(xlDatei.<Schandlaft>.@dichte, ".", Komma) * 100000
        ' The two factors are reciprocals. For a layout 200 wide and 100 long, `Ska_Faktor_Breite`
        ' is 0.5 and `Ska_Faktor_Hoehe` is 2. The panel height is then half of `Panel2`'s width.
        Ska_Faktor_Breite = Laenge / Breite
        Ska_Faktor_Hoehe = Breite / Laenge
        BreitePanel2 = Panel1.Width
        HoehePanel2 = CInt(Panel2.Width * Ska_Faktor_Breite)
        ' The starting size is saved apart from the working size, so it is kept while
        ' `BreitePanel2` and `HoehePanel2` change.
        OriginalBreitePanel2 = BreitePanel2
        OriginalHoehePanel2 = HoehePanel2

        ' Builds a starting grid of 5 rows by 10 columns, 50 tiles in all. `AnzahlSpalten` is
        ' reset on each row and ends at 10. `AnzahlZeilen` is not reset here, so it goes up by 5
        ' from whatever value it had.
        For y = 0 To 4
            AnzahlZeilen += 1
            AnzahlSpalten = 0
            For x = 0 To 9

                Dim neuesPanel As Panel = New Panel()
                With neuesPanel
                    ' `Tag` is typed Object. The member accesses on it below are therefore
                    ' late-bound, and each name must exist on `Daten_Tag` or the access fails at
                    ' run time. Grid positions in the tag start at 1, not 0.
                    .Tag = New Daten_Tag
                    .Tag.position_X = x + 1
                    .Tag.position_Y = y + 1
                    .Tag.name = ""
                    .Tag.clsid = ""
                    .Tag.Layer = 0
                    .Name = "Kachel"
                    .BackColor = Color.Silver
                    ' A new tile is empty: all its completion flags start out True and its name
                    ' and clsid are empty strings.
                    .Tag.GleisFertig = True
                    .Tag.SignalFertig = True
                    .Tag.fertigbearbeitet = True

                    ' Location and size both come from the tile index, the base tile size and the
                    ' current zoom level. This puts the tiles edge to edge in `Panel2`.
                    .Location = New Point(PosBerechnen(x + 1, GroesseX, CInt(ZoomStufe)), PosBerechnen(y + 1, GroesseY, CInt(ZoomStufe)))
                    .Size = New Point(GrBerechnen(GroesseX, CInt(ZoomStufe)), GrBerechnen(GroesseY, CInt(ZoomStufe)))
                    .Parent = Panel2

                    ' Every tile uses the same two mouse handlers. Tiles all share the name
                    ' "Kachel", so a handler has to tell them apart by the position in `Tag`.
                    AddHandler .MouseUp, AddressOf AKTION_BUTTON_MOUSEUP
                    AddHandler .MouseDown, AddressOf AKTION_BUTTON_MOUSEDOWN

                    .BackgroundImage = Nothing
                    .BackgroundImageLayout = ImageLayout.Stretch
                    .Tag.FarbeHintergrund = Color.Silver
                End With
                AnzahlSpalten += 1
            Next
        Next


        txt_Gesamt.Text = "S " & AnzahlSpalten & "  -  " & "Z  " & AnzahlZeilen

        Dim resourceSet As Object
        Dim resourceEntry As DictionaryEntry

        ' Walks all embedded resources and sorts the bitmaps by their key suffix. Silver is made
        ' transparent because silver is also the empty tile color.
        resourceSet = My.Resources.ResourceManager.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, True, True)
        For Each resourceEntry In resourceSet
            If resourceEntry.Value.GetType Is GetType(Bitmap) Then
                Dim loadBitmap As Bitmap = DirectCast(resourceEntry.Value, Bitmap)
                Dim MInhalt As String = resourceEntry.Key.ToString

                ' The three suffix tests do not overlap. For example, "x_20" ends in "20" and so
                ' matches only the signal group, not "_0". A bitmap whose key fits none of the
                ' suffixes is skipped.
                If MInhalt.EndsWith("_0") Then
                    loadBitmap.MakeTransparent(Color.Silver)
                    Dim IconID = BU.IconIDfestlegen(MInhalt, ListeTexte)
                    Dim neu = New Daten_Bilder
                    neu.Bild = loadBitmap
                    neu.Name = MInhalt
                    neu.IconID = IconID(0)
                    neu.Layer = IconID(1)
                    ' When the ID array from `IconIDfestlegen` has fewer than six entries, the
                    ' index error is swallowed here. Group, position and tooltip then keep their
                    ' default values.
                    Try
                        neu.Gruppe = IconID(3)
                        neu.Position = IconID(4)
                        neu.ToolTip = IconID(5)
                    Catch
                    End Try
                    ListeBilder.Add(neu)
                End If

                If MInhalt.EndsWith("_1") Or MInhalt.EndsWith("_2") Or MInhalt.EndsWith("_3") Or MInhalt.EndsWith("_4") Then
                    loadBitmap.MakeTransparent(Color.Silver)
                    Dim IconID = BU.IconIDfestlegen(MInhalt, ListeTexte)
                    Dim neu = New Daten_Bilder
                    neu.Bild = loadBitmap
                    neu.Name = MInhalt
                    neu.IconID = IconID(0)
                    neu.Layer = IconID(1)
                    ' Only lighting images read element 2 (the light count). Signal images read
                    ' just elements 0 and 1.
                    neu.AnzahlBeleuchtung = IconID(2)
                    ListeBilderBeleuchtung.Add(neu)
                End If

                If MInhalt.EndsWith("_10") Or MInhalt.EndsWith("_20") Or MInhalt.EndsWith("_30") Then
                    loadBitmap.MakeTransparent(Color.Silver)
                    Dim IconID = BU.IconIDfestlegen(MInhalt, ListeTexte)
                    Dim neu = New Daten_Bilder
                    neu.Bild = loadBitmap
                    neu.Name = MInhalt
                    neu.IconID = IconID(0)
                    neu.Layer = IconID(1)
                    ListeBilderSignale.Add(neu)
                End If
            End If
        Next


        Me.Enabled = True

        ' Each helper form gets a `DoEvents` after it is shown, so it is drawn before the next
        ' step runs.
        frm_Info.Show()
        frm_Info.Enabled = True
        Application.DoEvents()
        frm_Elemente.Show()
        frm_Elemente.Enabled = True
        Application.DoEvents()

        ' The handler is called directly with Nothing for sender and args, so it must not use
        ' either of them. It runs while `_StartPhase` is still True.
        frm_Info.btn_Ohne_Click(Nothing, Nothing)

        ' The start phase is cleared before the first `PuzzleAktualisieren`, so that refresh runs
        ' as a normal one and not as part of startup.
        _StartPhase = False

        PuzzleAktualisieren(False, False, False)
        frm_Info.E1_0.BackColor = Color.Red


        frm_Elemente.TabControl1.SelectedIndex = 0

        ' Reset only at the very end, after the forms, the tab selection and the first refresh are
        ' all in place.
        Startmodus = False

    End Sub

End Class
