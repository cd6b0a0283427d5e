''' <summary>
''' Dialog that replaces the current puzzle with a new grid of blank tiles. On load it fills its
''' captions from ListeTexte and checks the radio button that matches the shared LayerWas. On OK it
''' asks before discarding unsaved changes, writes the chosen layer back to LayerWas and Form1's
''' layer box, and clears the file path and the modified flag. It then rebuilds Form1.Panel2 from
''' the entered column and row counts and calls Form1.PuzzleAktualisieren. Non-numeric counts show
''' an error and keep the dialog open, after the layer, path and title have already been reset.
''' </summary>
Public Class frm_Neu
    Private Sub btn_ok_Click(sender As Object, e As System.EventArgs) Handles btn_ok.Click
        If PuzzleVeraendert = True Then
            ' Answering No closes the dialog and leaves the current puzzle untouched; only Yes goes
            ' on to discard it.
            If MsgBox(ListeTexte(24), MsgBoxStyle.YesNo, ListeTexte(22)) = MsgBoxResult.No Then
                Me.Close()
                Exit Sub
            End If
        End If
        ' The four checks are independent; if no button is checked, LayerWas and the layer text
        ' keep their previous values.
        If RadioButton1.Checked = True Then
            LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Rails
            Form1.txt_Layer.Text = ListeTexte(135)
        End If
        If RadioButton2.Checked = True Then
            LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Streets
            Form1.txt_Layer.Text = ListeTexte(136)
        End If
        If RadioButton3.Checked = True Then
            LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Tramways
            Form1.txt_Layer.Text = ListeTexte(137)
        End If
        If RadioButton4.Checked = True Then
            LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Sonstiges
            Form1.txt_Layer.Text = ListeTexte(138)
        End If
        ' This reset runs before the counts are validated, so it also takes effect when the input
        ' is rejected below.
        AnlagenNameInklPfad = ""
        PuzzleVeraendert = False
        Form1.Text = ProgrammUeberschrift
        Dim letzteSpalte As Integer, letzteZeile As Integer, istZahl As Boolean, istZahl2 As Boolean
        istZahl = IsNumeric(txt_Spalten.Text)
        istZahl2 = IsNumeric(txt_Reihen.Text)
        letzteSpalte = 0
        letzteZeile = 0
        If istZahl = False Or istZahl2 = False Then
            MsgBox(ListeTexte(25), MsgBoxStyle.Critical, ListeTexte(9))
        Else
            letzteSpalte = txt_Spalten.Text - 1 'Zählt die Teilstücke incl. 0 als Teilstück, deswegen -1
            letzteZeile = txt_Reihen.Text - 1
            ' Disposing a control removes it from Panel2.Controls, so index 0 always holds the
            ' next remaining tile while the loop bound stays the starting count; with 3 tiles,
            ' index 0 is disposed three times.
            For X As Integer = 0 To Form1.Panel2.Controls.Count - 1
                Form1.Panel2.Controls(0).Dispose()
            Next X
            AnzahlZeilen = 0
            AnzahlSpalten = 0
            ' For 4 columns and 3 rows, letzteSpalte is 3 and letzteZeile is 2, giving 12 tiles.
            ' AnzahlSpalten is reset for each row, so it ends at 4 and AnzahlZeilen ends at 3.
            For y As Integer = 0 To letzteZeile
                AnzahlZeilen += 1
                AnzahlSpalten = 0
                For x As Integer = 0 To letzteSpalte
                    Dim Kachel As Panel
                    Kachel = New Panel()
                    With Kachel
                        ' Tile positions are 1-based, so x = 0 becomes column 1; an empty name, an
                        ' empty clsid and layer 0 mark an unassigned tile.
                        .Tag = New Daten_Tag
                        .Tag.position_X = x + 1
                        .Tag.position_Y = y + 1
                        .Tag.name = ""
                        .Tag.clsid = ""
                        .Tag.Layer = 0
                        .Name = "Kachel"
                        .BackColor = Color.Silver

                        ' Pixel position and size come from Form1's helpers, using the tile size
                        ' GroesseX/GroesseY and the current ZoomStufe.
                        .Location = New Point(Form1.PosBerechnen(x + 1, GroesseX, ZoomStufe), Form1.PosBerechnen(y + 1, GroesseY, ZoomStufe))
                        .Size = New Point(Form1.GrBerechnen(GroesseX, ZoomStufe), Form1.GrBerechnen(GroesseY, ZoomStufe))
                        ' Setting Parent adds the tile to Panel2, which keeps it alive after the
                        ' local reference is cleared.
                        .Parent = Form1.Panel2
                        AddHandler .Click, AddressOf Form1.AKTION_BUTTON_MOUSEUP
                        AddHandler .MouseDown, AddressOf Form1.AKTION_BUTTON_MOUSEDOWN
                        .BackgroundImage = Form1.bt_Farbspender.BackgroundImage
                        .BackgroundImageLayout = ImageLayout.Stretch

                        .Tag.FarbeHintergrund = Color.Silver
                    End With
                    Kachel = Nothing
                    AnzahlSpalten += 1
                Next x
            Next y
            ' The current position returns to the top-left tile before Form1 redraws the puzzle.
            AktuellePositionX = 1
            AktuellePositionY = 1

            Form1.PuzzleAktualisieren(False, False, False)
            Me.Close()
        End If
    End Sub


    Private Sub frm_Neu_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = ListeTexte(51)
        grp_Neu.Text = ListeTexte(56)
        LAS.Text = ListeTexte(57)
        LAZ.Text = ListeTexte(58)
        ToolTip1.SetToolTip(txt_Spalten, ListeTexte(52))
        ToolTip1.SetToolTip(txt_Reihen, ListeTexte(53))
        btn_Abbrechen.Text = ListeTexte(59)
        btn_ok.Text = ListeTexte(60)
        ToolTip1.SetToolTip(btn_Abbrechen, ListeTexte(54))
        ToolTip1.SetToolTip(btn_ok, ListeTexte(55))
        RadioButton1.Text = ListeTexte(135)
        RadioButton2.Text = ListeTexte(136)
        RadioButton3.Text = ListeTexte(137)
        RadioButton4.Text = ListeTexte(138)
        GroupBox1.Text = ListeTexte(139)
        ' Preselects the last used layer; if LayerWas matches none of the four, no button is
        ' checked.
        If LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Rails Then
            RadioButton1.Checked = True
        End If
        If LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Streets Then
            RadioButton2.Checked = True
        End If
        If LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Tramways Then
            RadioButton3.Checked = True
        End If
        If LayerWas = ClsStructTELLAVEL_ID.enm_Layer.Sonstiges Then
            RadioButton4.Checked = True
        End If
    End Sub
End Class
