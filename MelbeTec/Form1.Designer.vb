Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnu_Datei = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Oeffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Speichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SpeichernUnter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Beenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Ausschneiden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Kopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Einfügen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Spalte = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_mS_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Reihe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_mR_loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Zuordnung_loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Ansicht = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Vergroessern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Verkleinern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Hilfe_Oben = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Workshop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Hilfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.IC_Neu = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.IC_Oeffnen = New System.Windows.Forms.ToolStripButton()
        Me.IC_Speichern = New System.Windows.Forms.ToolStripButton()
        Me.IC_SpeichernUnter = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.IC_Kopieren = New System.Windows.Forms.ToolStripButton()
        Me.IC_Ausschneiden = New System.Windows.Forms.ToolStripButton()
        Me.Ic_Einfuegen = New System.Windows.Forms.ToolStripButton()
        Me.IC_Loeschen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.IC_Vergroessern = New System.Windows.Forms.ToolStripButton()
        Me.IC_Verkleinern = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.IC_Gleise = New System.Windows.Forms.ToolStripButton()
        Me.bt_Farbspender = New System.Windows.Forms.ToolStripButton()
        Me.IC_Vorschau = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.IC_mS_hinzu = New System.Windows.Forms.ToolStripButton()
        Me.IC_mR_hinzu = New System.Windows.Forms.ToolStripButton()
        Me.IC_mS_Loeschen = New System.Windows.Forms.ToolStripButton()
        Me.IC_mR_Loeschen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.txt_Status = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.txt_Gesamt = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.txt_Layer = New System.Windows.Forms.ToolStripTextBox()
        Me.ctx_Menue_1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctx_Ausschneiden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_Kopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_Einfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctx_SpalteHinzu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_mS_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_ZeileHinzu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ctx_mR_Loeschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ctx_Zuweisung = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ctx_Menue_1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Datei, Me.mnu_Bearbeiten, Me.mnu_Ansicht, Me.mnu_Hilfe_Oben})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1074, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnu_Datei
        '
        Me.mnu_Datei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Neu, Me.mnu_Oeffnen, Me.mnu_Speichern, Me.mnu_SpeichernUnter, Me.ToolStripSeparator1, Me.mnu_Beenden})
        Me.mnu_Datei.Name = "mnu_Datei"
        Me.mnu_Datei.Size = New System.Drawing.Size(46, 20)
        Me.mnu_Datei.Text = "&Datei"
        Me.mnu_Datei.ToolTipText = "Datei Menü"
        '
        'mnu_Neu
        '
        Me.mnu_Neu.Name = "mnu_Neu"
        Me.mnu_Neu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnu_Neu.Size = New System.Drawing.Size(203, 22)
        Me.mnu_Neu.Text = "&Neues Puzzle"
        Me.mnu_Neu.ToolTipText = "Legen Sie ein neues Puzzle an"
        '
        'mnu_Oeffnen
        '
        Me.mnu_Oeffnen.Name = "mnu_Oeffnen"
        Me.mnu_Oeffnen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnu_Oeffnen.Size = New System.Drawing.Size(203, 22)
        Me.mnu_Oeffnen.Text = "Puzzle &laden"
        Me.mnu_Oeffnen.ToolTipText = "Laden Sie ein bereits vorhandenes Puzzle"
        '
        'mnu_Speichern
        '
        Me.mnu_Speichern.Name = "mnu_Speichern"
        Me.mnu_Speichern.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnu_Speichern.Size = New System.Drawing.Size(203, 22)
        Me.mnu_Speichern.Text = "Puzzle &speichern"
        Me.mnu_Speichern.ToolTipText = "Speichern Sie das aktuelle Puzzle ab"
        '
        'mnu_SpeichernUnter
        '
        Me.mnu_SpeichernUnter.Name = "mnu_SpeichernUnter"
        Me.mnu_SpeichernUnter.Size = New System.Drawing.Size(203, 22)
        Me.mnu_SpeichernUnter.Text = "Puzzle speichern &unter"
        Me.mnu_SpeichernUnter.ToolTipText = "Speichern Sie das aktuelle Puzzle unter einem neuen Namen ab"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(200, 6)
        '
        'mnu_Beenden
        '
        Me.mnu_Beenden.Name = "mnu_Beenden"
        Me.mnu_Beenden.Size = New System.Drawing.Size(203, 22)
        Me.mnu_Beenden.Text = "&Beenden"
        Me.mnu_Beenden.ToolTipText = "Beendet dieses Programm"
        '
        'mnu_Bearbeiten
        '
        Me.mnu_Bearbeiten.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Ausschneiden, Me.mnu_Kopieren, Me.mnu_Einfügen, Me.mnu_Loeschen, Me.ToolStripSeparator2, Me.mnu_Spalte, Me.mnu_mS_Loeschen, Me.mnu_Reihe, Me.mnu_mR_loeschen, Me.ToolStripSeparator4, Me.mnu_Zuordnung_loeschen})
        Me.mnu_Bearbeiten.Name = "mnu_Bearbeiten"
        Me.mnu_Bearbeiten.Size = New System.Drawing.Size(75, 20)
        Me.mnu_Bearbeiten.Text = "&Bearbeiten"
        '
        'mnu_Ausschneiden
        '
        Me.mnu_Ausschneiden.Image = Global.MelbeTec.My.Resources.Resources.cut_icon1
        Me.mnu_Ausschneiden.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnu_Ausschneiden.Name = "mnu_Ausschneiden"
        Me.mnu_Ausschneiden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnu_Ausschneiden.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Ausschneiden.Text = "&Ausschneiden"
        Me.mnu_Ausschneiden.ToolTipText = "Schneidet markierte Elemente aus dem Puzzle aus"
        '
        'mnu_Kopieren
        '
        Me.mnu_Kopieren.Image = Global.MelbeTec.My.Resources.Resources.copy_icon1
        Me.mnu_Kopieren.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnu_Kopieren.Name = "mnu_Kopieren"
        Me.mnu_Kopieren.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnu_Kopieren.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Kopieren.Text = "&Kopieren"
        Me.mnu_Kopieren.ToolTipText = "Kopiert markierte Teile aus dem Puzzle"
        '
        'mnu_Einfügen
        '
        Me.mnu_Einfügen.Enabled = False
        Me.mnu_Einfügen.Image = Global.MelbeTec.My.Resources.Resources.paste_icon1
        Me.mnu_Einfügen.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnu_Einfügen.Name = "mnu_Einfügen"
        Me.mnu_Einfügen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnu_Einfügen.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Einfügen.Text = "&Einfügen"
        Me.mnu_Einfügen.ToolTipText = "Fügt zuvor kopierte Teile in das Puzzle ein"
        '
        'mnu_Loeschen
        '
        Me.mnu_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.delete_icon
        Me.mnu_Loeschen.Name = "mnu_Loeschen"
        Me.mnu_Loeschen.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.mnu_Loeschen.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Loeschen.Text = "Elemente Löschen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(269, 6)
        '
        'mnu_Spalte
        '
        Me.mnu_Spalte.Image = Global.MelbeTec.My.Resources.Resources.table_column_add
        Me.mnu_Spalte.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnu_Spalte.Name = "mnu_Spalte"
        Me.mnu_Spalte.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnu_Spalte.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Spalte.Text = "&Spalte hinzufügen"
        Me.mnu_Spalte.ToolTipText = "Fügen Sie eine Spalte zu Ihrem Puzzle hinzu"
        '
        'mnu_mS_Loeschen
        '
        Me.mnu_mS_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_column_delete
        Me.mnu_mS_Loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnu_mS_Loeschen.Name = "mnu_mS_Loeschen"
        Me.mnu_mS_Loeschen.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnu_mS_Loeschen.Size = New System.Drawing.Size(272, 38)
        Me.mnu_mS_Loeschen.Text = "Spalte löschen"
        '
        'mnu_Reihe
        '
        Me.mnu_Reihe.Image = Global.MelbeTec.My.Resources.Resources.table_row_add
        Me.mnu_Reihe.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnu_Reihe.Name = "mnu_Reihe"
        Me.mnu_Reihe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mnu_Reihe.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Reihe.Text = "Zeile hinzufügen"
        Me.mnu_Reihe.ToolTipText = "Fügen Sie eine Reihe zu Ihrem Puzzle hinzu"
        '
        'mnu_mR_loeschen
        '
        Me.mnu_mR_loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_row_delete
        Me.mnu_mR_loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnu_mR_loeschen.Name = "mnu_mR_loeschen"
        Me.mnu_mR_loeschen.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mnu_mR_loeschen.Size = New System.Drawing.Size(272, 38)
        Me.mnu_mR_loeschen.Text = "Zeile löschen"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(269, 6)
        '
        'mnu_Zuordnung_loeschen
        '
        Me.mnu_Zuordnung_loeschen.Image = Global.MelbeTec.My.Resources.Resources.delete_icon
        Me.mnu_Zuordnung_loeschen.Name = "mnu_Zuordnung_loeschen"
        Me.mnu_Zuordnung_loeschen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnu_Zuordnung_loeschen.Size = New System.Drawing.Size(272, 38)
        Me.mnu_Zuordnung_loeschen.Text = "Alle Zuweisungen löschen"
        '
        'mnu_Ansicht
        '
        Me.mnu_Ansicht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Vergroessern, Me.mnu_Verkleinern})
        Me.mnu_Ansicht.Name = "mnu_Ansicht"
        Me.mnu_Ansicht.Size = New System.Drawing.Size(59, 20)
        Me.mnu_Ansicht.Text = "&Ansicht"
        '
        'mnu_Vergroessern
        '
        Me.mnu_Vergroessern.Name = "mnu_Vergroessern"
        Me.mnu_Vergroessern.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.mnu_Vergroessern.Size = New System.Drawing.Size(179, 22)
        Me.mnu_Vergroessern.Text = "Ver&größern"
        Me.mnu_Vergroessern.ToolTipText = "Vergrößern Sie die Ansicht des Puzzle"
        '
        'mnu_Verkleinern
        '
        Me.mnu_Verkleinern.Name = "mnu_Verkleinern"
        Me.mnu_Verkleinern.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.mnu_Verkleinern.Size = New System.Drawing.Size(179, 22)
        Me.mnu_Verkleinern.Text = "Ver&kleinern"
        Me.mnu_Verkleinern.ToolTipText = "Verkleinern Sie die Ansicht des Puzzle"
        '
        'mnu_Hilfe_Oben
        '
        Me.mnu_Hilfe_Oben.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Workshop, Me.mnu_Hilfe})
        Me.mnu_Hilfe_Oben.Name = "mnu_Hilfe_Oben"
        Me.mnu_Hilfe_Oben.Size = New System.Drawing.Size(44, 20)
        Me.mnu_Hilfe_Oben.Text = "&Hilfe"
        Me.mnu_Hilfe_Oben.ToolTipText = "Ruefen Sie die Hilfe auf"
        '
        'mnu_Workshop
        '
        Me.mnu_Workshop.Name = "mnu_Workshop"
        Me.mnu_Workshop.Size = New System.Drawing.Size(163, 22)
        Me.mnu_Workshop.Text = "Video-Workshop"
        Me.mnu_Workshop.Visible = False
        '
        'mnu_Hilfe
        '
        Me.mnu_Hilfe.Name = "mnu_Hilfe"
        Me.mnu_Hilfe.Size = New System.Drawing.Size(163, 22)
        Me.mnu_Hilfe.Text = "&Hilfe"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1074, 457)
        Me.Panel1.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.LightSlateGray
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(3, 42)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(3000, 2000)
        Me.Panel2.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Silver
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IC_Neu, Me.ToolStripSeparator8, Me.IC_Oeffnen, Me.IC_Speichern, Me.IC_SpeichernUnter, Me.ToolStripSeparator7, Me.IC_Kopieren, Me.IC_Ausschneiden, Me.Ic_Einfuegen, Me.IC_Loeschen, Me.ToolStripSeparator11, Me.IC_Vergroessern, Me.IC_Verkleinern, Me.ToolStripSeparator6, Me.IC_Gleise, Me.bt_Farbspender, Me.IC_Vorschau, Me.ToolStripSeparator9, Me.IC_mS_hinzu, Me.IC_mR_hinzu, Me.IC_mS_Loeschen, Me.IC_mR_Loeschen, Me.ToolStripSeparator10, Me.txt_Status, Me.ToolStripSeparator12, Me.txt_Gesamt, Me.ToolStripSeparator13, Me.txt_Layer})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1074, 39)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'IC_Neu
        '
        Me.IC_Neu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Neu.Image = CType(resources.GetObject("IC_Neu.Image"), System.Drawing.Image)
        Me.IC_Neu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Neu.Name = "IC_Neu"
        Me.IC_Neu.Size = New System.Drawing.Size(23, 36)
        Me.IC_Neu.Text = "ToolStripButton1"
        Me.IC_Neu.ToolTipText = "Anlegen eines neuen Puzzle"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 39)
        '
        'IC_Oeffnen
        '
        Me.IC_Oeffnen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Oeffnen.Image = CType(resources.GetObject("IC_Oeffnen.Image"), System.Drawing.Image)
        Me.IC_Oeffnen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Oeffnen.Name = "IC_Oeffnen"
        Me.IC_Oeffnen.Size = New System.Drawing.Size(23, 36)
        Me.IC_Oeffnen.Text = "ToolStripButton1"
        Me.IC_Oeffnen.ToolTipText = "Vorhandenes Puzzle öffnen"
        '
        'IC_Speichern
        '
        Me.IC_Speichern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Speichern.Image = CType(resources.GetObject("IC_Speichern.Image"), System.Drawing.Image)
        Me.IC_Speichern.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Speichern.Name = "IC_Speichern"
        Me.IC_Speichern.Size = New System.Drawing.Size(23, 36)
        Me.IC_Speichern.Text = "ToolStripButton2"
        Me.IC_Speichern.ToolTipText = "Puzzle speichern"
        '
        'IC_SpeichernUnter
        '
        Me.IC_SpeichernUnter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_SpeichernUnter.Image = CType(resources.GetObject("IC_SpeichernUnter.Image"), System.Drawing.Image)
        Me.IC_SpeichernUnter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_SpeichernUnter.Name = "IC_SpeichernUnter"
        Me.IC_SpeichernUnter.Size = New System.Drawing.Size(23, 36)
        Me.IC_SpeichernUnter.Text = "Szenario unter neuem Namen speichern"
        Me.IC_SpeichernUnter.ToolTipText = "Puzzle unter neuem Namen speichern"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'IC_Kopieren
        '
        Me.IC_Kopieren.AutoSize = False
        Me.IC_Kopieren.BackColor = System.Drawing.Color.Silver
        Me.IC_Kopieren.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Kopieren.Enabled = False
        Me.IC_Kopieren.Image = Global.MelbeTec.My.Resources.Resources.copy_icon1
        Me.IC_Kopieren.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_Kopieren.ImageTransparentColor = System.Drawing.Color.Black
        Me.IC_Kopieren.Margin = New System.Windows.Forms.Padding(5, 2, 2, 2)
        Me.IC_Kopieren.Name = "IC_Kopieren"
        Me.IC_Kopieren.Size = New System.Drawing.Size(32, 32)
        Me.IC_Kopieren.Text = "ToolStripButton1"
        Me.IC_Kopieren.ToolTipText = "Kopieren der markierten Element in die Zwischenablage"
        '
        'IC_Ausschneiden
        '
        Me.IC_Ausschneiden.AutoSize = False
        Me.IC_Ausschneiden.BackColor = System.Drawing.Color.Silver
        Me.IC_Ausschneiden.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Ausschneiden.Enabled = False
        Me.IC_Ausschneiden.Image = Global.MelbeTec.My.Resources.Resources.cut_icon1
        Me.IC_Ausschneiden.ImageTransparentColor = System.Drawing.Color.Black
        Me.IC_Ausschneiden.Margin = New System.Windows.Forms.Padding(2)
        Me.IC_Ausschneiden.Name = "IC_Ausschneiden"
        Me.IC_Ausschneiden.Size = New System.Drawing.Size(32, 32)
        Me.IC_Ausschneiden.Text = "ToolStripButton2"
        Me.IC_Ausschneiden.ToolTipText = "Ausschneiden der markierten Elemente"
        '
        'Ic_Einfuegen
        '
        Me.Ic_Einfuegen.AutoSize = False
        Me.Ic_Einfuegen.BackColor = System.Drawing.Color.Silver
        Me.Ic_Einfuegen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Ic_Einfuegen.Enabled = False
        Me.Ic_Einfuegen.Image = Global.MelbeTec.My.Resources.Resources.paste_icon1
        Me.Ic_Einfuegen.ImageTransparentColor = System.Drawing.Color.Black
        Me.Ic_Einfuegen.Margin = New System.Windows.Forms.Padding(2)
        Me.Ic_Einfuegen.Name = "Ic_Einfuegen"
        Me.Ic_Einfuegen.Size = New System.Drawing.Size(32, 32)
        Me.Ic_Einfuegen.Text = "ToolStripButton3"
        Me.Ic_Einfuegen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Ic_Einfuegen.ToolTipText = "Einfügen an der gewählten Stelle aus der Zwischenablage"
        '
        'IC_Loeschen
        '
        Me.IC_Loeschen.AutoSize = False
        Me.IC_Loeschen.BackColor = System.Drawing.Color.Silver
        Me.IC_Loeschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Loeschen.Enabled = False
        Me.IC_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.delete_icon
        Me.IC_Loeschen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Loeschen.Margin = New System.Windows.Forms.Padding(5, 1, 5, 2)
        Me.IC_Loeschen.Name = "IC_Loeschen"
        Me.IC_Loeschen.Size = New System.Drawing.Size(36, 36)
        Me.IC_Loeschen.Text = "ToolStripButton1"
        Me.IC_Loeschen.ToolTipText = "Löscht die markierten Elemente"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 39)
        '
        'IC_Vergroessern
        '
        Me.IC_Vergroessern.AutoSize = False
        Me.IC_Vergroessern.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.IC_Vergroessern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Vergroessern.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_Vergroessern.ImageTransparentColor = System.Drawing.Color.MediumAquamarine
        Me.IC_Vergroessern.Name = "IC_Vergroessern"
        Me.IC_Vergroessern.Size = New System.Drawing.Size(24, 24)
        Me.IC_Vergroessern.Text = "Vergrößern"
        '
        'IC_Verkleinern
        '
        Me.IC_Verkleinern.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.IC_Verkleinern.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Verkleinern.Enabled = False
        Me.IC_Verkleinern.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_Verkleinern.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Verkleinern.Name = "IC_Verkleinern"
        Me.IC_Verkleinern.Size = New System.Drawing.Size(23, 36)
        Me.IC_Verkleinern.Text = "ToolStripButton1"
        Me.IC_Verkleinern.ToolTipText = "Verkleinern"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'IC_Gleise
        '
        Me.IC_Gleise.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Gleise.Image = CType(resources.GetObject("IC_Gleise.Image"), System.Drawing.Image)
        Me.IC_Gleise.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Gleise.Name = "IC_Gleise"
        Me.IC_Gleise.Size = New System.Drawing.Size(23, 36)
        Me.IC_Gleise.Text = "ToolStripButton1"
        Me.IC_Gleise.ToolTipText = "Das Gleisbild erstellen oder bearbeiten"
        Me.IC_Gleise.Visible = False
        '
        'bt_Farbspender
        '
        Me.bt_Farbspender.BackColor = System.Drawing.Color.Silver
        Me.bt_Farbspender.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bt_Farbspender.Image = CType(resources.GetObject("bt_Farbspender.Image"), System.Drawing.Image)
        Me.bt_Farbspender.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bt_Farbspender.Name = "bt_Farbspender"
        Me.bt_Farbspender.Size = New System.Drawing.Size(23, 36)
        Me.bt_Farbspender.Text = "ToolStripButton1"
        Me.bt_Farbspender.Visible = False
        '
        'IC_Vorschau
        '
        Me.IC_Vorschau.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_Vorschau.Image = CType(resources.GetObject("IC_Vorschau.Image"), System.Drawing.Image)
        Me.IC_Vorschau.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_Vorschau.Name = "IC_Vorschau"
        Me.IC_Vorschau.Size = New System.Drawing.Size(23, 36)
        Me.IC_Vorschau.Text = "ToolStripButton1"
        Me.IC_Vorschau.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator9.Visible = False
        '
        'IC_mS_hinzu
        '
        Me.IC_mS_hinzu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_mS_hinzu.Image = Global.MelbeTec.My.Resources.Resources.table_column_add
        Me.IC_mS_hinzu.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_mS_hinzu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_mS_hinzu.Margin = New System.Windows.Forms.Padding(5, 1, 0, 2)
        Me.IC_mS_hinzu.Name = "IC_mS_hinzu"
        Me.IC_mS_hinzu.Size = New System.Drawing.Size(36, 36)
        Me.IC_mS_hinzu.Text = "ToolStripButton1"
        Me.IC_mS_hinzu.ToolTipText = "Einfügen einer neuen Spalte rechts von der gewählten"
        '
        'IC_mR_hinzu
        '
        Me.IC_mR_hinzu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_mR_hinzu.Image = Global.MelbeTec.My.Resources.Resources.table_row_add
        Me.IC_mR_hinzu.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_mR_hinzu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_mR_hinzu.Name = "IC_mR_hinzu"
        Me.IC_mR_hinzu.Size = New System.Drawing.Size(36, 36)
        Me.IC_mR_hinzu.Text = "ToolStripButton1"
        Me.IC_mR_hinzu.ToolTipText = "Neue Zeile einfügen unterhalt der gewählten"
        '
        'IC_mS_Loeschen
        '
        Me.IC_mS_Loeschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_mS_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_column_delete
        Me.IC_mS_Loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_mS_Loeschen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_mS_Loeschen.Name = "IC_mS_Loeschen"
        Me.IC_mS_Loeschen.Size = New System.Drawing.Size(36, 36)
        Me.IC_mS_Loeschen.Text = "ToolStripButton2"
        Me.IC_mS_Loeschen.ToolTipText = "Die markierte Spalte wird gelöscht"
        '
        'IC_mR_Loeschen
        '
        Me.IC_mR_Loeschen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.IC_mR_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_row_delete
        Me.IC_mR_Loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IC_mR_Loeschen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.IC_mR_Loeschen.Margin = New System.Windows.Forms.Padding(0, 1, 3, 2)
        Me.IC_mR_Loeschen.Name = "IC_mR_Loeschen"
        Me.IC_mR_Loeschen.Size = New System.Drawing.Size(36, 36)
        Me.IC_mR_Loeschen.Text = "ToolStripButton3"
        Me.IC_mR_Loeschen.ToolTipText = "Die markierte Zeile wird gelöscht"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 39)
        '
        'txt_Status
        '
        Me.txt_Status.BackColor = System.Drawing.Color.White
        Me.txt_Status.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Status.Font = New System.Drawing.Font("Segoe UI Semibold", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txt_Status.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.txt_Status.Name = "txt_Status"
        Me.txt_Status.ReadOnly = True
        Me.txt_Status.ShortcutsEnabled = False
        Me.txt_Status.Size = New System.Drawing.Size(100, 39)
        Me.txt_Status.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_Status.ToolTipText = "Zeigt den aktuellen Status der Bearbeitung an."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 39)
        '
        'txt_Gesamt
        '
        Me.txt_Gesamt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Gesamt.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txt_Gesamt.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.txt_Gesamt.Name = "txt_Gesamt"
        Me.txt_Gesamt.Size = New System.Drawing.Size(100, 39)
        Me.txt_Gesamt.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 39)
        '
        'txt_Layer
        '
        Me.txt_Layer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Layer.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txt_Layer.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.txt_Layer.Name = "txt_Layer"
        Me.txt_Layer.Size = New System.Drawing.Size(200, 39)
        Me.txt_Layer.Text = "Gleis"
        Me.txt_Layer.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ctx_Menue_1
        '
        Me.ctx_Menue_1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctx_Ausschneiden, Me.ctx_Kopieren, Me.ctx_Einfuegen, Me.ctx_Loeschen, Me.ToolStripSeparator3, Me.ctx_SpalteHinzu, Me.ctx_mS_Loeschen, Me.ctx_ZeileHinzu, Me.ctx_mR_Loeschen, Me.ToolStripSeparator5, Me.ctx_Zuweisung})
        Me.ctx_Menue_1.Name = "ctx_Menue_1"
        Me.ctx_Menue_1.Size = New System.Drawing.Size(273, 358)
        '
        'ctx_Ausschneiden
        '
        Me.ctx_Ausschneiden.Image = Global.MelbeTec.My.Resources.Resources.cut_icon1
        Me.ctx_Ausschneiden.ImageTransparentColor = System.Drawing.Color.Black
        Me.ctx_Ausschneiden.Name = "ctx_Ausschneiden"
        Me.ctx_Ausschneiden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.ctx_Ausschneiden.Size = New System.Drawing.Size(272, 38)
        Me.ctx_Ausschneiden.Text = "Ausschneiden"
        '
        'ctx_Kopieren
        '
        Me.ctx_Kopieren.Image = Global.MelbeTec.My.Resources.Resources.copy_icon1
        Me.ctx_Kopieren.ImageTransparentColor = System.Drawing.Color.Black
        Me.ctx_Kopieren.Name = "ctx_Kopieren"
        Me.ctx_Kopieren.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.ctx_Kopieren.Size = New System.Drawing.Size(272, 38)
        Me.ctx_Kopieren.Text = "Kopieren"
        '
        'ctx_Einfuegen
        '
        Me.ctx_Einfuegen.Enabled = False
        Me.ctx_Einfuegen.Image = Global.MelbeTec.My.Resources.Resources.paste_icon1
        Me.ctx_Einfuegen.ImageTransparentColor = System.Drawing.Color.Black
        Me.ctx_Einfuegen.Name = "ctx_Einfuegen"
        Me.ctx_Einfuegen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.ctx_Einfuegen.Size = New System.Drawing.Size(272, 38)
        Me.ctx_Einfuegen.Text = "Einfügen"
        '
        'ctx_Loeschen
        '
        Me.ctx_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.delete_icon
        Me.ctx_Loeschen.Name = "ctx_Loeschen"
        Me.ctx_Loeschen.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ctx_Loeschen.Size = New System.Drawing.Size(272, 38)
        Me.ctx_Loeschen.Text = "Elemente Löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(269, 6)
        '
        'ctx_SpalteHinzu
        '
        Me.ctx_SpalteHinzu.Image = Global.MelbeTec.My.Resources.Resources.table_column_add
        Me.ctx_SpalteHinzu.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ctx_SpalteHinzu.Name = "ctx_SpalteHinzu"
        Me.ctx_SpalteHinzu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.ctx_SpalteHinzu.Size = New System.Drawing.Size(272, 38)
        Me.ctx_SpalteHinzu.Text = "Spalte hinzufügen"
        '
        'ctx_mS_Loeschen
        '
        Me.ctx_mS_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_column_delete
        Me.ctx_mS_Loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ctx_mS_Loeschen.Name = "ctx_mS_Loeschen"
        Me.ctx_mS_Loeschen.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.ctx_mS_Loeschen.Size = New System.Drawing.Size(272, 38)
        Me.ctx_mS_Loeschen.Text = "Spalte löschen"
        '
        'ctx_ZeileHinzu
        '
        Me.ctx_ZeileHinzu.Image = Global.MelbeTec.My.Resources.Resources.table_row_add
        Me.ctx_ZeileHinzu.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ctx_ZeileHinzu.Name = "ctx_ZeileHinzu"
        Me.ctx_ZeileHinzu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.ctx_ZeileHinzu.Size = New System.Drawing.Size(272, 38)
        Me.ctx_ZeileHinzu.Text = "Zeile hinzufügen"
        '
        'ctx_mR_Loeschen
        '
        Me.ctx_mR_Loeschen.Image = Global.MelbeTec.My.Resources.Resources.table_row_delete
        Me.ctx_mR_Loeschen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ctx_mR_Loeschen.Name = "ctx_mR_Loeschen"
        Me.ctx_mR_Loeschen.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.ctx_mR_Loeschen.Size = New System.Drawing.Size(272, 38)
        Me.ctx_mR_Loeschen.Text = "Zeile löschen"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(269, 6)
        '
        'ctx_Zuweisung
        '
        Me.ctx_Zuweisung.Image = Global.MelbeTec.My.Resources.Resources.delete_icon
        Me.ctx_Zuweisung.Name = "ctx_Zuweisung"
        Me.ctx_Zuweisung.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.ctx_Zuweisung.Size = New System.Drawing.Size(272, 38)
        Me.ctx_Zuweisung.Text = "Alle Zuweisungen löschen"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1074, 481)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "Form1"
        Me.Text = "Puzzle Editor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ctx_Menue_1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
