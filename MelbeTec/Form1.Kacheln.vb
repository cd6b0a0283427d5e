Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Kacheln bearbeiten"

    ''' <summary>
    ''' Mouse button pressed on a tile. With Shift pressed before (_ShiftGedrueckt) the tile is
    ''' only marked red for copying and deleting. Otherwise it becomes the current tile, and the
    ''' right button opens the tile menu.
    ''' </summary>
    Public Sub AKTION_BUTTON_MOUSEDOWN(ByVal sender As Object, ByVal e As MouseEventArgs)
        If _ShiftGedrueckt Then
            sender.BackColor = Color.Red
            Exit Sub
        End If
        AktuellePositionX = sender.Tag.Position_X
        AktuellePositionY = sender.Tag.Position_Y
        ' A right-click keeps the red marks, so the tile menu acts on them like the Bearbeiten menu.
        Dim Markiert = Panel2.Controls.Cast(Of Control).Where(Function(k) e.Button = MouseButtons.Right And k.BackColor = Color.Red).ToList
        PuzzleAktualisieren(False, False, False)
        Markiert.ForEach(Sub(k) k.BackColor = Color.Red)
        BereichCopyPastFreigeben(True)
        If e.Button = MouseButtons.Right Then ctx_Menue_1.Show(sender, e.Location)
    End Sub

    ''' <summary>
    ''' Left button released on a tile: the icon chosen in frm_Elemente (IMG) goes into the layer
    ''' of the current tab (Layer): tracks into slot 1, signals into the marked slot 2 to 4 with
    ''' their slot image, the fourth tab into slot 5.
    ''' </summary>
    Public Sub AKTION_BUTTON_MOUSEUP(ByVal sender As Object, ByVal e As EventArgs)
        Dim Maus = TryCast(e, MouseEventArgs)
        If IMG Is Nothing Or _ShiftGedrueckt Or (Maus IsNot Nothing AndAlso Maus.Button <> MouseButtons.Left) Then Exit Sub

        Dim IconID As Integer = 0
        For Each Eintrag In ListeBilder
            If IsEqual(Eintrag.Bild, IMG) Then
                IconID = Eintrag.IconID
                Exit For
            End If
        Next

        Dim T = sender.Tag
        Dim Slot As Integer = 0
        If Layer = 3 Then
            Slot = _PosSigInPuzzle
            For Each Eintrag In ListeBilderSignale
                If Eintrag.Name = "_" & IconID & "_" & Slot & "0" Then
                    CallByName(T, "IMG_" & Slot + 1, CallType.Set, Eintrag.Bild)
                    CallByName(T, "ICON_" & Slot + 1, CallType.Set, IconID)
                End If
            Next
        ElseIf Layer = 4 Then
            Slot = 4
            T.ICON_5 = IconID
            T.IMG_5 = IMG
        Else
            T.ICON_1 = IconID
            T.IMG_1 = IMG
        End If
        T.FarbeHintergrund = If(Komplett_Zugeordnet(T, Slot = 0, Slot), Color.Silver, Color.LightPink)
        KachelZeichnen(sender)
        PuzzleVeraendert = True
        PuzzleAktualisieren(False, False, False)
    End Sub

    ''' <summary>
    ''' Draws the tile from its five layers the way IC_Oeffnen_Click composes them.
    ''' </summary>
    Public Sub KachelZeichnen(ByVal _Kachel As Object)
        Dim bmp As New Bitmap(My.Resources._99_0, 100, 100)
        Dim g As Graphics = Graphics.FromImage(bmp)
        For Each Bild As Bitmap In {_Kachel.Tag.IMG_1, _Kachel.Tag.IMG_2, _Kachel.Tag.IMG_3, _Kachel.Tag.IMG_4, _Kachel.Tag.IMG_5}
            If Bild IsNot Nothing Then g.DrawImage(Bild, 0, 0)
        Next
        g.Dispose()
        bmp.MakeTransparent(Color.Silver)
        _Kachel.BackgroundImage = bmp
    End Sub

    ''' <summary>
    ''' A copy of a tile's tag moved by one place: along the row (_Spalte) or the column, forward
    ''' (_Plus) or back. _Veraendert becomes the copy's Veraendert flag.
    ''' </summary>
    Friend Function TAG_Wechseln(ByVal _Tag As Object, ByVal _Spalte As Boolean, ByVal _Plus As Boolean, ByVal _Veraendert As Boolean) As Daten_Tag
        Dim Neu As Daten_Tag = _Tag.Kopie()
        Dim Schritt As Integer = If(_Plus, 1, -1)
        If _Spalte Then
            Neu.Position_X += Schritt
        Else
            Neu.Position_Y += Schritt
        End If
        Neu.Veraendert = _Veraendert
        Return Neu
    End Function

    ''' <summary>
    ''' Deletes the column of the current tile, like mnu_mR_loeschen_Click deletes its row.
    ''' </summary>
    Private Sub mnu_mS_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_mS_Loeschen.Click
        frm_Elemente.Hide()
        frm_Info.Hide()

        If AnzahlSpalten = 3 Then
            MsgBox(ListeTexte(2), MsgBoxStyle.Information, ListeTexte(3))
        Else
            PuzzleAktualisieren(True, False, False)
            If MsgBox(ListeTexte(1), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then
                For X As Integer = Panel2.Controls.Count - 1 To 0 Step -1
                    If Panel2.Controls(X).Tag.Position_X = AktuellePositionX Then Panel2.Controls(X).Dispose()
                Next
                For Each o_Ctrl In Panel2.Controls
                    If o_Ctrl.Tag.Position_X > AktuellePositionX Then
                        o_Ctrl.Tag = TAG_Wechseln(o_Ctrl.Tag, True, False, True)
                        o_Ctrl.Location = New Point(PosBerechnen(o_Ctrl.Tag.Position_X, GroesseX, ZoomStufe), PosBerechnen(o_Ctrl.Tag.Position_Y, GroesseY, ZoomStufe))
                    End If
                Next
                If AktuellePositionX = AnzahlSpalten Then AktuellePositionX -= 1
                AnzahlSpalten -= 1
                txt_Gesamt.Text = "S " & AnzahlSpalten & "  -  Z  " & AnzahlZeilen
                PuzzleVeraendert = True
            End If
            PuzzleAktualisieren(False, False, False)
        End If

        If _Sonstiges = False And _KomplettZuordnen = False Then frm_Elemente.Show()
        frm_Info.Show()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Pastes the copied tiles with all their data at the current tile; several tiles keep their
    ''' places relative to the top left one. After a cut the source tiles are emptied first.
    ''' </summary>
    Private Sub mnu_Einfügen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Einfügen.Click
        If Not EtwasKopiert Or ListeZuKopieren.Count = 0 Then Exit Sub

        Dim MinX As Integer = ListeZuKopieren.Min(Function(k) CInt(k.Tag.Position_X))
        Dim MinY As Integer = ListeZuKopieren.Min(Function(k) CInt(k.Tag.Position_Y))
        Dim Tags As New List(Of Daten_Tag)
        Dim Bilder As New List(Of Image)
        For Each Quelle In ListeZuKopieren
            Tags.Add(Quelle.Tag.Kopie())
            Bilder.Add(Quelle.BackgroundImage)
            If ausgeschnitten Then
                Quelle.Tag = New Daten_Tag With {.Position_X = Quelle.Tag.Position_X, .Position_Y = Quelle.Tag.Position_Y, .FarbeHintergrund = Color.Silver}
                Quelle.BackgroundImage = bt_Farbspender.BackgroundImage
            End If
        Next

        For i As Integer = 0 To Tags.Count - 1
            Tags(i).Position_X += AktuellePositionX - MinX
            Tags(i).Position_Y += AktuellePositionY - MinY
            For Each Ziel In Panel2.Controls
                If Ziel.Tag.Position_X = Tags(i).Position_X And Ziel.Tag.Position_Y = Tags(i).Position_Y Then
                    Ziel.Tag = Tags(i)
                    Ziel.BackgroundImage = Bilder(i)
                    Exit For
                End If
            Next
        Next

        ' What was cut is pasted once.
        If ausgeschnitten Then EtwasKopiert = False
        ausgeschnitten = False
        PuzzleAktualisieren(False, False, False)
        PuzzleVeraendert = True
    End Sub

    Private Sub IC_Neu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Neu.Click, mnu_Neu.Click
        frm_Neu.ShowDialog()
    End Sub

    Private Sub mnu_Vergroessern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Vergroessern.Click
        If IC_Vergroessern.Enabled Then IC_Vergroessern.PerformClick()
    End Sub

    Private Sub mnu_Verkleinern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Verkleinern.Click
        If IC_Verkleinern.Enabled Then IC_Verkleinern.PerformClick()
    End Sub

#End Region

End Class
