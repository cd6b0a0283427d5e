' Loads a track layout from an INI-style file into the tile grid of Panel2, replacing whatever
' grid was shown before. The click handler reads the grid size and layer from the "TELLAVEL"
' section, then reads one section per tile named "column,row". Each tile's icon, track, signal,
' switch and camera values are stored in a Daten_Tag. Pictures for the tile are looked up in
' ListeBilder and ListeBilderSignale and layered into one bitmap. Shared form state such as
' PuzzleVeraendert, AnzahlZeilen, AnzahlSpalten and the current position is reset, and
' PuzzleAktualisieren redraws the grid.
Imports System.Runtime.InteropServices
Imports System.Data.SQLite


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole open sequence in one pass: offer to save, pick a file, clear the old tiles,
    ''' rebuild every tile from the file, then refresh the view.
    ''' </summary>
    Private Sub IC_Oeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Oeffnen.Click

        ' Both tool windows are hidden for the duration of the dialog and load. They are shown
        ' again at the end even if the dialog is cancelled.
        frm_Info.Hide()
        frm_Elemente.Hide()

        '--- Letzten Datei noch nicht gespeichert ----
        If PuzzleVeraendert Then
            ' Answering No discards the unsaved changes, and answering Yes saves them. In both
            ' cases the open dialog follows, so there is no way to abort here.
            If MsgBox(ListeTexte(8), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then
                ' The save handler is called directly with no sender or event arguments.
                mnu_Speichern_Click(Nothing, Nothing) '--- Speichern ----
            End If
        End If


        ' The title and filter come from the localized text list, and the dialog starts in the
        ' EEPGBSPfad folder. FileName is cleared so a previous selection is not preselected.
        With OpenFileDialog1
            .Title = ListeTexte(9)
            .InitialDirectory = EEPGBSPfad
            .Filter = ListeTexte(7)
            .FileName = ""
            .Multiselect = False
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            AnlagenNameInklPfad = OpenFileDialog1.FileName

            ' InStrRev finds the last backslash, and Mid takes everything after it. For
            ' "C:\Anlagen\Test.x" that is position 11, so the result is "Test.x". With no
            ' backslash, InStrRev returns 0 and the whole string is kept.
            Dim AnlagenName As String = Mid(AnlagenNameInklPfad, InStrRev(AnlagenNameInklPfad, "\") + 1)

            Me.Text = ProgrammUeberschrift & " - " & AnlagenName

            ' GetPrivateProfileString fills this space-padded buffer and returns the number of
            ' characters it copied. Strings.Left then cuts off the unused padding. Values longer
            ' than the buffer come back cut short.
            Dim Puffer As String = New String(" "c, 1024)
            Dim PufferLaenge As Integer = GetPrivateProfileString("TELLAVEL", "Size", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
            Dim ZeilenText As String = Strings.Left(Puffer, PufferLaenge)
            ' Size holds "columns,rows", so index 0 is the column count and index 1 is the row
            ' count. The strings are converted implicitly to Integer in the next two lines.
            Dim TextZeile() As String = Split(ZeilenText, ",")

            Dim AnzahlSpaltenDatei As Integer = TextZeile(0)
            Dim AnzahlZeilenDatei As Integer = TextZeile(1)

            Dim PufferLayer As String = New String(" "c, 1024)
            Dim LayerLaenge As Integer = GetPrivateProfileString("TELLAVEL", "Layer", Nothing, PufferLayer, PufferLayer.Length, AnlagenNameInklPfad)
            Dim Zeile As String = Strings.Left(PufferLayer, LayerLaenge)
            ' LayerWas is set from the Layer text by implicit conversion.
            LayerWas = Zeile

            ' Layer values 1 to 4 map to text entries 135, 137, 136 and 138 in that order. Any
            ' other value leaves txt_Layer unchanged.
            If LayerWas = 1 Then txt_Layer.Text = ListeTexte(135)
            If LayerWas = 2 Then txt_Layer.Text = ListeTexte(137)
            If LayerWas = 3 Then txt_Layer.Text = ListeTexte(136)
            If LayerWas = 4 Then txt_Layer.Text = ListeTexte(138)

            ' The count is taken once before the loop starts. Disposing a control removes it from
            ' the collection, so index 0 is always the next remaining control until all are gone.
            For i As Integer = 0 To Panel2.Controls.Count - 1
                Panel2.Controls(0).Dispose()
            Next

            ' AnzahlZeilen and AnzahlSpalten are rebuilt by counting as tiles are created. After
            ' the loops they equal the file's row and column counts; AnzahlSpalten is reset to 0
            ' at the start of each row.
            AnzahlZeilen = 0
            AnzahlSpalten = 0

            For Zeilen As Integer = 0 To AnzahlZeilenDatei - 1

                AnzahlZeilen += 1
                AnzahlSpalten = 0

                For Spalten As Integer = 0 To AnzahlSpaltenDatei - 1

                    ' Section names are 1-based and put the column first. For example, Spalten = 2
                    ' and Zeilen = 1 give the section "3,2".
                    Dim TextKachel As String = CStr(Spalten + 1) + "," + CStr(Zeilen + 1)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "Icons", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(Puffer, PufferLaenge)
                    ' If the key is missing, the empty default makes Split return a single empty
                    ' element. That fails the Count = 4 test below, so the tile keeps its plain
                    ' silver look with the bt_Farbspender image.
                    Dim zerlegt() As String = Split(ZeilenText, ",")

                    Dim Block_A As String = "0"
                    Dim Block_B As String = "0"
                    Dim Block_C As String = "0"
                    Dim Block_D As String = "0"

                    PufferLaenge = GetPrivateProfileString(TextKachel, "TracksA", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    Block_A = Strings.Left(Puffer, PufferLaenge)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "TracksB", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    Block_B = Strings.Left(Puffer, PufferLaenge)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "TracksC", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    Block_C = Strings.Left(Puffer, PufferLaenge)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "TracksD", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    Block_D = Strings.Left(Puffer, PufferLaenge)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "Signals", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(Puffer, PufferLaenge)
                    Dim zerlegtSignale() As String = Split(ZeilenText, ",")

                    Dim IDforSwitch As String = ""
                    PufferLaenge = GetPrivateProfileString(TextKachel, "Switch", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    IDforSwitch = Strings.Left(Puffer, PufferLaenge)

                    Dim weiche As Integer = 0 '---nicht benötigte ID's mit "0" auffüllen..
                    ' A missing Switch key gives 0, and any other text is converted with CInt.
                    If IDforSwitch = "" Then weiche = 0 Else weiche = CInt(IDforSwitch)

                    PufferLaenge = GetPrivateProfileString(TextKachel, "SwitchSet", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(Puffer, PufferLaenge)
                    Dim zerlegtSwitchSet() As String = Split(ZeilenText, ",")


                    PufferLaenge = GetPrivateProfileString(TextKachel, "Camera", Nothing, Puffer, Puffer.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(Puffer, PufferLaenge)

                    Dim Kameraname As String = ZeilenText

                    ' Each tile is a Panel whose Tag holds a Daten_Tag with its 1-based grid
                    ' position, its icons, tracks, signals and images. The mouse handlers added
                    ' below work on this Tag.
                    Dim NeueKachel As New Panel

                    With NeueKachel
                        'Eigenschaften speichern .....
                        NeueKachel.Tag = New Daten_Tag
                        NeueKachel.Tag.position_X = Spalten + 1
                        NeueKachel.Tag.position_Y = Zeilen + 1
                        .Name = "Kachel"
                        .BackColor = System.Drawing.Color.Silver

                        ' Pixel position and size come from PosBerechnen and GrBerechnen, using
                        ' the 1-based grid index, the tile size and the current ZoomStufe.
                        .Location = New Point(PosBerechnen(Spalten + 1, GroesseX, ZoomStufe), PosBerechnen(Zeilen + 1, GroesseY, ZoomStufe))
                        .Size = New Point(GrBerechnen(GroesseX, ZoomStufe), GrBerechnen(GroesseY, ZoomStufe))

                        ' Setting Parent adds the tile to Panel2.Controls, the collection that was
                        ' emptied above.
                        .Parent = Panel2

                        AddHandler NeueKachel.MouseUp, AddressOf AKTION_BUTTON_MOUSEUP
                        AddHandler NeueKachel.MouseDown, AddressOf AKTION_BUTTON_MOUSEDOWN

                        .BackgroundImage = bt_Farbspender.BackgroundImage
                        .BackgroundImageLayout = ImageLayout.Stretch
                        NeueKachel.Tag.FarbeHintergrund = System.Drawing.Color.Silver

                        ' Only a four-part Icons value is decoded. It is read as one base icon
                        ' followed by three signal icons, and the branches below test the base
                        ' icon and the first signal slot.
                        If zerlegt.Count = 4 Then
                            ' A base icon of 36 marks a gap. Its ID is moved to Icon_5 and slot 1
                            ' is cleared, so the gap picture becomes the top layer IMG_5.
                            If zerlegt(0) = 36 Then  '---- Lücke ----

                                NeueKachel.Tag.Icon_1 = 0
                                NeueKachel.Tag.Icon_2 = zerlegt(1)
                                NeueKachel.Tag.Icon_3 = zerlegt(2)
                                NeueKachel.Tag.Icon_4 = zerlegt(3)
                                NeueKachel.Tag.Icon_5 = zerlegt(0)
                                NeueKachel.Tag.kameraName = Kameraname
                                NeueKachel.Tag.fertigbearbeitet = True

                                For Each TEMP In ListeBilder
                                    If zerlegt(0) = TEMP.IconID Then
                                        NeueKachel.Tag.IMG_5 = TEMP.Bild
                                        '--- IMG_5 ausfüllen - Luecke ----
                                        NeueKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                            ElseIf zerlegt(1) = 37 Or zerlegt(1) = 38 Or zerlegt(1) = 39 Or zerlegt(1) = 44 Then  '---- Gleisabschluss ----

                                NeueKachel.Tag.Icon_1 = 0
                                NeueKachel.Tag.Icon_2 = 0
                                NeueKachel.Tag.Icon_3 = 0
                                NeueKachel.Tag.Icon_4 = 0

                                Dim GleisabschlussID As String = ""
                                If zerlegt(1) = 37 Then GleisabschlussID = CStr(1000)
                                If zerlegt(1) = 38 Then GleisabschlussID = CStr(1001)
                                If zerlegt(1) = 39 Then GleisabschlussID = CStr(1002)
                                If zerlegt(1) = 44 Then GleisabschlussID = CStr(1003)

                                NeueKachel.Tag.Icon_5 = GleisabschlussID
                                NeueKachel.Tag.fertigbearbeitet = True
                                NeueKachel.Tag.ID_2 = zerlegtSignale(0)
                                NeueKachel.Tag.ID_3 = zerlegtSignale(1)
                                NeueKachel.Tag.ID_4 = zerlegtSignale(2)

                                For Each TEMP In ListeBilder
                                    If GleisabschlussID = TEMP.IconID Then
                                        '--- IMG_5 ausfüllen - Gleisabschluss ----
                                        NeueKachel.Tag.IMG_5 = TEMP.Bild
                                        NeueKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                            Else

                                ' A tile counts as finished only when its base icon is above 0 and
                                ' TracksA is not 0. For base icon 0 the flag is not set here.
                                If zerlegt(0) > 0 Then
                                    If Block_A = 0 Then
                                        NeueKachel.Tag.fertigbearbeitet = False
                                    Else
                                        NeueKachel.Tag.fertigbearbeitet = True
                                    End If
                                End If
                                NeueKachel.Tag.Icon_1 = zerlegt(0)
                                NeueKachel.Tag.Icon_2 = zerlegt(1)
                                NeueKachel.Tag.Icon_3 = zerlegt(2)
                                NeueKachel.Tag.Icon_4 = zerlegt(3)

                                NeueKachel.Tag.Track_A = Block_A
                                NeueKachel.Tag.Track_B = Block_B
                                NeueKachel.Tag.Track_C = Block_C
                                NeueKachel.Tag.Track_D = Block_D
                                NeueKachel.Tag.ID_2 = zerlegtSignale(0)
                                NeueKachel.Tag.ID_3 = zerlegtSignale(1)
                                NeueKachel.Tag.ID_4 = zerlegtSignale(2)

                                NeueKachel.Tag.switch = weiche
                                ' Up to four comma-separated SwitchSet values fill sets A to D in
                                ' order. Further values are ignored, and sets with no value are
                                ' not assigned.
                                For SetNr As Integer = 0 To zerlegtSwitchSet.Count - 1
                                    If SetNr = 0 Then NeueKachel.Tag.switchSet_A = zerlegtSwitchSet(SetNr)
                                    If SetNr = 1 Then NeueKachel.Tag.switchSet_B = zerlegtSwitchSet(SetNr)
                                    If SetNr = 2 Then NeueKachel.Tag.switchSet_C = zerlegtSwitchSet(SetNr)
                                    If SetNr = 3 Then NeueKachel.Tag.switchSet_D = zerlegtSwitchSet(SetNr)
                                Next

                                '--- IMG_1 ausfüllen - normale Gleise ----
                                For Each TEMP In ListeBilder
                                    If zerlegt(0) = TEMP.IconID Then
                                        NeueKachel.Tag.IMG_1 = TEMP.Bild '--- IMG_1 ausfüllen - normale Gleise
                                        NeueKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                                If zerlegt(1) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        ' A signal picture matches when characters 2 and 3 of its
                                        ' name equal the icon ID text and the name ends in "_10".
                                        ' The "_20" and "_30" suffixes below select the pictures
                                        ' for the second and third signal slots.
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(1) And TEMP.Name.EndsWith("_10") Then
                                            NeueKachel.Tag.IMG_2 = TEMP.Bild
                                            '--- IMG_2 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                                If zerlegt(2) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(2) And TEMP.Name.EndsWith("_20") Then
                                            NeueKachel.Tag.IMG_3 = TEMP.Bild
                                            '--- IMG_3 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                                If zerlegt(3) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(3) And TEMP.Name.EndsWith("_30") Then
                                            NeueKachel.Tag.IMG_4 = TEMP.Bild
                                            '--- IMG_4 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If

                            'Kachel ummalen....
                            Dim TrackA As Boolean = Komplett_Zugeordnet(NeueKachel.Tag, True, 0)
                            ' The five results of Komplett_Zugeordnet, for slot 0 with True and
                            ' slots 1 to 4 with False, decide the stored background colour. If any
                            ' is True the colour stays Silver; otherwise it is LightPink.
                            Dim TrackB As Boolean = Komplett_Zugeordnet(NeueKachel.Tag, False, 1)
                            Dim TrackC As Boolean = Komplett_Zugeordnet(NeueKachel.Tag, False, 2)
                            Dim TrackD As Boolean = Komplett_Zugeordnet(NeueKachel.Tag, False, 3)
                            Dim TrackE As Boolean = Komplett_Zugeordnet(NeueKachel.Tag, False, 4)

                            If TrackA Or TrackB Or TrackC Or TrackD Or TrackE Then
                                NeueKachel.Tag.FarbeHintergrund = System.Drawing.Color.Silver
                            Else
                                NeueKachel.Tag.FarbeHintergrund = System.Drawing.Color.LightPink
                            End If

                            ' The tile picture is composed on a 100 by 100 copy of the _99_0
                            ' resource. Layers are drawn in the order IMG_1 to IMG_5, so later
                            ' layers cover earlier ones.
                            Dim bmp As New Bitmap(My.Resources._99_0, 100, 100)
                            Dim g As Graphics = Graphics.FromImage(bmp)

                            ' Slots that were never filled stay empty. DrawImage then throws, and
                            ' the matching empty Catch skips that layer.
                            Dim img1 As Bitmap = NeueKachel.Tag.img_1
                            Dim img2 As Bitmap = NeueKachel.Tag.img_2
                            Dim img3 As Bitmap = NeueKachel.Tag.img_3
                            Dim img4 As Bitmap = NeueKachel.Tag.img_4
                            Dim img5 As Bitmap = NeueKachel.Tag.img_5

                            Try
                                g.DrawImage(img1, 0, 0)
                            Catch ex As Exception

                            End Try

                            Try
                                g.DrawImage(img2, 0, 0)
                            Catch ex As Exception

                            End Try

                            Try
                                g.DrawImage(img3, 0, 0)
                            Catch ex As Exception

                            End Try

                            Try
                                g.DrawImage(img4, 0, 0)
                            Catch ex As Exception

                            End Try

                            Try
                                g.DrawImage(img5, 0, 0)
                            Catch ex As Exception

                            End Try
                            g.Dispose()

                            ' Silver pixels in the composed image become transparent, so the
                            ' panel's Silver BackColor shows through them.
                            bmp.MakeTransparent(Color.Silver)

                            NeueKachel.BackgroundImage = bmp
                            NeueKachel.BackgroundImageLayout = ImageLayout.Stretch

                        End If

                    End With

                    AnzahlSpalten += 1

                Next

                ' This is set after every row, so the freshly loaded grid counts as unchanged when
                ' loading ends.
                PuzzleVeraendert = False

            Next

            ' The selection goes back to the top-left tile (1,1) before the grid is redrawn.
            AktuellePositionX = 1
            AktuellePositionY = 1
            PuzzleAktualisieren(False, False, False)

        End If

        ' The element window comes back only when neither the _Sonstiges mode nor the
        ' _KomplettZuordnen mode is active. The info window is always shown again.
        If _Sonstiges = False And _KomplettZuordnen = False Then frm_Elemente.Show()
        frm_Info.Show()

        Me.Focus()

    End Sub

End Class
