Imports System.Runtime.InteropServices
Imports System.Data.SQLite


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Hides both tool windows, offers to save pending changes, then rebuilds every tile panel from
    ''' the chosen layout file and redraws. The tool windows are shown again at the end even when
    ''' the dialog is cancelled.
    ''' </summary>
    Private Sub IC_Oeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Oeffnen.Click

        frm_Info.Hide()
        frm_Elemente.Hide()

        '--- Letzten Datei noch nicht gespeichert ----
        If PuzzleVeraendert Then
            ' Yes saves through the menu handler before the file dialog opens. No drops the
            ' changes. Either way the open dialog follows.
            If MsgBox(ListeTexte(8), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then
                mnu_Speichern_Click(Nothing, Nothing) '--- Speichern ----
            End If
        End If


        With OpenFileDialog1
            .Title = ListeTexte(9)
            .InitialDirectory = EEPGBSPfad
            .Filter = ListeTexte(7)
            ' Cleared so the dialog does not preselect the previously opened file.
            .FileName = ""
            .Multiselect = False
        End With

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            AnlagenNameInklPfad = OpenFileDialog1.FileName

            ' Keeps the text after the last backslash. With no backslash InStrRev gives 0, so Mid
            ' starts at 1 and returns the whole path.
            Dim AnlagenName As String = Mid(AnlagenNameInklPfad, InStrRev(AnlagenNameInklPfad, "\") + 1)

            Me.Text = ProgrammUeberschrift & " - " & AnlagenName

            ' The buffer is reused for every key, so each read must be cut to the returned length.
            ' Otherwise, characters left from a longer earlier value would remain. Values longer
            ' than 1024 characters come back truncated.
            Dim text As String = New String(" "c, 1024)
            Dim text2 As Integer = GetPrivateProfileString("TELLAVEL", "Size", Nothing, text, text.Length, AnlagenNameInklPfad)
            Dim ZeilenText As String = Strings.Left(text, text2)
            Dim TextZeile() As String = Split(ZeilenText, ",")

            ' "Size" is stored as columns,rows. A missing key splits to a single empty element, so
            ' these conversions fail.
            Dim AnzahlSpaltenDatei As Integer = TextZeile(0)
            Dim AnzahlZeilenDatei As Integer = TextZeile(1)

            Dim Text27 As String = New String(" "c, 1024)
            Dim Text3 As Integer = GetPrivateProfileString("TELLAVEL", "Layer", Nothing, Text27, Text27.Length, AnlagenNameInklPfad)
            Dim Zeile As String = Strings.Left(Text27, Text3)
            LayerWas = Zeile

            ' The text indices are not in layer order: 2 uses 137 and 3 uses 136. Any value
            ' outside 1 to 4 leaves the label unchanged.
            If LayerWas = 1 Then txt_Layer.Text = ListeTexte(135)
            If LayerWas = 2 Then txt_Layer.Text = ListeTexte(137)
            If LayerWas = 3 Then txt_Layer.Text = ListeTexte(136)
            If LayerWas = 4 Then txt_Layer.Text = ListeTexte(138)

            ' Disposing a child removes it from Panel2.Controls, so index 0 is always the next
            ' remaining tile. The count is taken once before the first pass.
            For i As Integer = 0 To Panel2.Controls.Count - 1
                Panel2.Controls(0).Dispose()
            Next

            Dim EOF_Was As Boolean = False

            Dim R_Eker As Boolean = False
            Dim R_Kollision As Boolean = False
            Dim R_Baustelle As Boolean = False
            Dim R_Streckensperrung As Boolean = False

            Dim Zeilen_Was As String

            AnzahlZeilen = 0
            AnzahlSpalten = 0

            For Zeilen As Integer = 0 To AnzahlZeilenDatei - 1

                AnzahlZeilen += 1
                ' Reset per row, so after loading it equals the column count of the last row.
                AnzahlSpalten = 0

                For Spalten As Integer = 0 To AnzahlSpaltenDatei - 1

                    ' Section names are 1-based "column,row". For example, Spalten = 2 and Zeilen
                    ' = 0 give "3,1".
                    Dim TextKachel As String = CStr(Spalten + 1) + "," + CStr(Zeilen + 1)

                    text2 = GetPrivateProfileString(TextKachel, "Icons", Nothing, text, text.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(text, text2)
                    Dim zerlegt() As String = Split(ZeilenText, ",")

                    '--- Stop ----
                    If Zeilen = 2 And Spalten = 4 Then
                        Zeilen_Was = ""
                    End If

                    Dim Block_A As String = "0"
                    Dim Block_B As String = "0"
                    Dim Block_C As String = "0"
                    Dim Block_D As String = "0"

                    text2 = GetPrivateProfileString(TextKachel, "TracksA", Nothing, text, text.Length, AnlagenNameInklPfad)
                    Block_A = Strings.Left(text, text2)

                    text2 = GetPrivateProfileString(TextKachel, "TracksB", Nothing, text, text.Length, AnlagenNameInklPfad)
                    Block_B = Strings.Left(text, text2)

                    text2 = GetPrivateProfileString(TextKachel, "TracksC", Nothing, text, text.Length, AnlagenNameInklPfad)
                    Block_C = Strings.Left(text, text2)

                    text2 = GetPrivateProfileString(TextKachel, "TracksD", Nothing, text, text.Length, AnlagenNameInklPfad)
                    Block_D = Strings.Left(text, text2)

                    text2 = GetPrivateProfileString(TextKachel, "Signals", Nothing, text, text.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(text, text2)
                    Dim zerlegt7() As String = Split(ZeilenText, ",")

                    Dim IDforSwitch As String = ""
                    text2 = GetPrivateProfileString(TextKachel, "Switch", Nothing, text, text.Length, AnlagenNameInklPfad)
                    IDforSwitch = Strings.Left(text, text2)

                    ' A tile without a Switch key gets switch ID 0.
                    Dim weiche As Integer = 0 '---nicht benötigte ID's mit "0" auffüllen..
                    If IDforSwitch = "" Then weiche = 0 Else weiche = CInt(IDforSwitch)

                    text2 = GetPrivateProfileString(TextKachel, "SwitchSet", Nothing, text, text.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(text, text2)
                    Dim zerlegt18() As String = Split(ZeilenText, ",")


                    text2 = GetPrivateProfileString(TextKachel, "Camera", Nothing, text, text.Length, AnlagenNameInklPfad)
                    ZeilenText = Strings.Left(text, text2)

                    Dim Kameraname As String = ZeilenText

                    Dim ButonKachel As New Panel

                    With ButonKachel
                        'Eigenschaften speichern .....
                        ButonKachel.Tag = New Daten_Tag
                        ButonKachel.Tag.position_X = Spalten + 1
                        ButonKachel.Tag.position_Y = Zeilen + 1
                        .Name = "Kachel"
                        .BackColor = System.Drawing.Color.Silver

                        ' Position and size come from the 1-based tile index and the current zoom
                        ' level, matching the section numbering.
                        .Location = New Point(PosBerechnen(Spalten + 1, GroesseX, ZoomStufe), PosBerechnen(Zeilen + 1, GroesseY, ZoomStufe))
                        .Size = New Point(GrBerechnen(GroesseX, ZoomStufe), GrBerechnen(GroesseY, ZoomStufe))

                        ' Setting Parent adds the tile to Panel2.Controls, which the disposal loop
                        ' above clears on the next open.
                        .Parent = Panel2

                        AddHandler ButonKachel.MouseUp, AddressOf AKTION_BUTTON_MOUESEUP
                        AddHandler ButonKachel.MouseDown, AddressOf AKTION_BUTTON1_MOUESEDOWN

                        ' Default look. Tiles whose Icons entry does not have exactly four parts
                        ' keep it and get no tag data beyond position and colour.
                        .BackgroundImage = bt_Farbspender.BackgroundImage
                        .BackgroundImageLayout = ImageLayout.Stretch
                        ButonKachel.Tag.FarbeHintergrund = System.Drawing.Color.Silver

                        If zerlegt.Count = 4 Then
                            ' This branch stores the first icon value in Icon_5 rather than
                            ' Icon_1, and sets no track or signal data.
                            If zerlegt(0) = 36 Then  '---- Lücke ----

                                ButonKachel.Tag.Icon_1 = 0
                                ButonKachel.Tag.Icon_2 = zerlegt(1)
                                ButonKachel.Tag.Icon_3 = zerlegt(2)
                                ButonKachel.Tag.Icon_4 = zerlegt(3)
                                ButonKachel.Tag.Icon_5 = zerlegt(0)
                                ButonKachel.Tag.kameraName = Kameraname
                                ButonKachel.Tag.fertigbearbeitet = True

                                For Each TEMP In ListeBilder
                                    If zerlegt(0) = TEMP.IconID Then
                                        ButonKachel.Tag.IMG_5 = TEMP.Bild
                                        '--- IMG_5 ausfüllen - Luecke ----
                                        ButonKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                            ElseIf zerlegt(1) = 37 Or zerlegt(1) = 38 Or zerlegt(1) = 39 Or zerlegt(1) = 44 Then  '---- Gleisabschluss ----

                                ' The second icon value 37, 38, 39 or 44 maps to image ID 1000,
                                ' 1001, 1002 or 1003, which is stored as Icon_5. The Signals entry
                                ' must have at least three parts here.
                                ButonKachel.Tag.Icon_1 = 0
                                ButonKachel.Tag.Icon_2 = 0
                                ButonKachel.Tag.Icon_3 = 0
                                ButonKachel.Tag.Icon_4 = 0

                                Dim GleisadschlussID As String = ""
                                If zerlegt(1) = 37 Then GleisadschlussID = CStr(1000)
                                If zerlegt(1) = 38 Then GleisadschlussID = CStr(1001)
                                If zerlegt(1) = 39 Then GleisadschlussID = CStr(1002)
                                If zerlegt(1) = 44 Then GleisadschlussID = CStr(1003)

                                ButonKachel.Tag.Icon_5 = GleisadschlussID
                                ButonKachel.Tag.fertigbearbeitet = True
                                ButonKachel.Tag.ID_2 = zerlegt7(0)
                                ButonKachel.Tag.ID_3 = zerlegt7(1)
                                ButonKachel.Tag.ID_4 = zerlegt7(2)

                                For Each TEMP In ListeBilder
                                    If GleisadschlussID = TEMP.IconID Then
                                        '--- IMG_5 ausfüllen - Gleisabschluss ----
                                        ButonKachel.Tag.IMG_5 = TEMP.Bild
                                        ButonKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                            Else

                                ' fertigbearbeitet is only assigned when the first icon is above
                                ' 0. Otherwise it keeps whatever Daten_Tag starts with.
                                If zerlegt(0) > 0 Then
                                    If Block_A = 0 Then
                                        ButonKachel.Tag.fertigbearbeitet = False
                                    Else
                                        ButonKachel.Tag.fertigbearbeitet = True
                                    End If
                                End If
                                ButonKachel.Tag.Icon_1 = zerlegt(0)
                                ButonKachel.Tag.Icon_2 = zerlegt(1)
                                ButonKachel.Tag.Icon_3 = zerlegt(2)
                                ButonKachel.Tag.Icon_4 = zerlegt(3)

                                ButonKachel.Tag.Track_A = Block_A
                                ButonKachel.Tag.Track_B = Block_B
                                ButonKachel.Tag.Track_C = Block_C
                                ButonKachel.Tag.Track_D = Block_D
                                ButonKachel.Tag.ID_2 = zerlegt7(0)
                                ButonKachel.Tag.ID_3 = zerlegt7(1)
                                ButonKachel.Tag.ID_4 = zerlegt7(2)

                                ButonKachel.Tag.switch = weiche
                                ' At most the first four SwitchSet parts are used. Fewer parts
                                ' leave the remaining switchSet fields as they were.
                                For SetNr As Integer = 0 To zerlegt18.Count - 1
                                    If SetNr = 0 Then ButonKachel.Tag.switchSet_A = zerlegt18(SetNr)
                                    If SetNr = 1 Then ButonKachel.Tag.switchSet_B = zerlegt18(SetNr)
                                    If SetNr = 2 Then ButonKachel.Tag.switchSet_C = zerlegt18(SetNr)
                                    If SetNr = 3 Then ButonKachel.Tag.switchSet_D = zerlegt18(SetNr)
                                Next

                                '--- IMG_1 ausfüllen - normale Gleise ----
                                For Each TEMP In ListeBilder
                                    If zerlegt(0) = TEMP.IconID Then
                                        ButonKachel.Tag.IMG_1 = TEMP.Bild '--- IMG_1 ausfüllen - normale Gleise
                                        ButonKachel.BackgroundImage = TEMP.Bild
                                        Exit For
                                    End If
                                Next

                                If zerlegt(1) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        ' Both sides are strings, so characters 2 and 3 of the
                                        ' image name must equal the saved value exactly. For
                                        ' example, a name like "S12_20" only matches the text "12"
                                        ' in the third slot. The suffixes _10, _20 and _30 select
                                        ' the image for slots 2, 3 and 4.
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(1) And TEMP.Name.EndsWith("_10") Then
                                            ButonKachel.Tag.IMG_2 = TEMP.Bild
                                            '--- IMG_2 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                                If zerlegt(2) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(2) And TEMP.Name.EndsWith("_20") Then
                                            ButonKachel.Tag.IMG_3 = TEMP.Bild
                                            '--- IMG_3 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                                If zerlegt(3) <> 0 Then
                                    For Each TEMP In ListeBilderSignale
                                        If Mid(TEMP.Name, 2, 2) = zerlegt(3) And TEMP.Name.EndsWith("_30") Then
                                            ButonKachel.Tag.IMG_4 = TEMP.Bild
                                            '--- IMG_4 ausfüllen - Signale
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If

                            'Kachel ummalen....
                            Dim TrackA As Boolean = Komplett_Zugeordnet(ButonKachel.Tag, True, 0)
                            Dim TrackB As Boolean = Komplett_Zugeordnet(ButonKachel.Tag, False, 1)
                            Dim TrackC As Boolean = Komplett_Zugeordnet(ButonKachel.Tag, False, 2)
                            Dim TrackD As Boolean = Komplett_Zugeordnet(ButonKachel.Tag, False, 3)
                            Dim TrackE As Boolean = Komplett_Zugeordnet(ButonKachel.Tag, False, 4)

                            If TrackA Or TrackB Or TrackC Or TrackD Or TrackE Then
                                ButonKachel.Tag.FarbeHintergrund = System.Drawing.Color.Silver
                            Else
                                ButonKachel.Tag.FarbeHintergrund = System.Drawing.Color.LightPink
                            End If

                            ' Layers are drawn in order 1 to 5 onto a 100x100 copy of the
                            ' resource, so later layers cover earlier ones. Each draw has its own
                            ' Try, so a layer image that is Nothing is skipped without stopping
                            ' the others.
                            Dim bmp As New Bitmap(My.Resources._99_0, 100, 100)
                            Dim g As Graphics = Graphics.FromImage(bmp)

                            Dim img1 As Bitmap = ButonKachel.Tag.img_1
                            Dim img2 As Bitmap = ButonKachel.Tag.img_2
                            Dim img3 As Bitmap = ButonKachel.Tag.img_3
                            Dim img4 As Bitmap = ButonKachel.Tag.img_4
                            Dim img5 As Bitmap = ButonKachel.Tag.img_5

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

                            ' Silver pixels become transparent so the panel's background colour
                            ' shows through the composed image.
                            bmp.MakeTransparent(Color.Silver)

                            ButonKachel.BackgroundImage = bmp
                            ButonKachel.BackgroundImageLayout = ImageLayout.Stretch

                        End If

                    End With

                    AnzahlSpalten += 1

                Next

                ' Cleared once per row, so a freshly loaded layout counts as unchanged.
                PuzzleVeraendert = False

            Next

            ' The current tile is reset to 1,1 before the view is refreshed.
            AktuellePositionX = 1
            AktuellePositionY = 1
            PuzzleAktualisieren(False, False, False)

        End If

        ' The element window only reappears when neither _Sonstiges nor _KomplettZuordnen is set.
        ' The info window always reappears.
        If _Sonstiges = False And _KomplettZuordnen = False Then frm_Elemente.Show()
        frm_Info.Show()

        Me.Focus()

    End Sub

End Class
