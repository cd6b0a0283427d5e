' Grows the tile grid in Panel2 by one column or one row at the cursor position, and blanks the
' tiles marked red after the user confirms. Each tile is a Panel whose Tag holds a Daten_Tag with
' its 1-based grid position, and its location is placed at (position - 1) * tile size * ZoomStufe.
' Inserting moves the tiles past the cursor one slot on and raises AnzahlSpalten or AnzahlZeilen.
' It then fills the freed slot with new silver tiles, calls PuzzleAktualisieren before and after,
' and finally sets PuzzleVeraendert. The context-menu entries forward to the matching menu
' handlers.
Imports System.Runtime.CompilerServices
Imports System.Drawing.Text
Imports System.Data.SQLite
Imports System
Imports System.Timers
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts an empty column right after column AktuellePositionX; rows are left in place.
    ''' </summary>
    Private Sub mnu_Spalte_Click(sender As Object, e As EventArgs) Handles mnu_Spalte.Click

        PuzzleAktualisieren(True, False, False)
        Dim seite2 As Integer
        For seite As Integer = 0 To AnzahlZeilen - 1
            seite2 = seite + 1
            For spalte As Integer = 0 To AnzahlSpalten - 1
                Dim spalte2 As Integer = spalte + 1
                ' Only columns to the right of the cursor move; column AktuellePositionX and the
                ' ones before it keep their slots.
                If spalte2 > AktuellePositionX Then
                    For Each ptrObject In Panel2.Controls

                        ' Members are resolved by late binding, so every control in Panel2 must
                        ' carry a Tag with these members. The first unmarked tile at this position
                        ' is taken.
                        If ptrObject.tag.position_x = spalte2 And ptrObject.tag.position_Y = seite2 And ptrObject.tag.veraendert = False Then

                            ' Because column c sits at (c - 1) * width, spalte2 * width is the
                            ' next slot. Example: GroesseX 20, ZoomStufe 2, AktuellePositionX 3
                            ' moves column 4 from x 120 to x 160. The row stays at (seite2 - 1) *
                            ' height.
                            Dim NeueX As Integer = spalte2 * (GroesseX * ZoomStufe)
                            Dim NeueY As Integer = seite * (GroesseY * ZoomStufe)

                            ptrObject.Location = New Point(NeueX, NeueY)

                            Dim Ptr As Daten_Tag = TAG_Wechseln(ptrObject.tag, True, True, False)

                            ptrObject.tag = Nothing
                            ptrObject.tag = Ptr
                            ' Marking the tile keeps later steps of this pass from moving it a
                            ' second time, even if its new tag matches a later position.
                            ptrObject.tag.veraendert = True
                            Exit For

                        End If
                    Next

                End If
            Next
        Next
        'Merken das in dieser Spalte noch was hinzugefügt wurde
        AnzahlSpalten += 1
        ' Shows the grid size as columns (S) and rows (Z).
        txt_Gesamt.Text = "S " & AnzahlSpalten & "  -  Z  " & AnzahlZeilen


        ' The count is raised before this loop so that i reaches AktuellePositionX + 1 even when
        ' the cursor is on the last column. Example: 5 columns with cursor 5 needs i = 6. This
        ' loop adds one new tile per row.
        For j As Integer = 1 To AnzahlZeilen
            For i As Integer = 1 To AnzahlSpalten
                If i = AktuellePositionX + 1 Then

                    Dim neuerPanel As New Panel


                    neuerPanel.Tag = New Daten_Tag()
                    neuerPanel.Tag.position_X = i
                    neuerPanel.Tag.position_Y = j
                    neuerPanel.Tag.name = ""

                    neuerPanel.Name = "Kachel"
                    neuerPanel.BackColor = Color.Silver

                    neuerPanel.Location = New Point((i - 1) * (GroesseX * ZoomStufe), (j - 1) * (GroesseY * ZoomStufe))
                    neuerPanel.Size = New Point(GrBerechnen(GroesseX, ZoomStufe), GrBerechnen(GroesseY, ZoomStufe))

                    neuerPanel.Parent = Panel2
                    ' New tiles get the same mouse handlers and background image as the existing
                    ' ones, so they can be edited straight away.
                    AddHandler neuerPanel.MouseUp, AddressOf AKTION_BUTTON_MOUSEUP
                    AddHandler neuerPanel.MouseDown, AddressOf AKTION_BUTTON_MOUSEDOWN
                    neuerPanel.BackgroundImage = bt_Farbspender.BackgroundImage
                    neuerPanel.BackgroundImageLayout = ImageLayout.Stretch
                    neuerPanel.Tag.FarbeHintergrund = Color.Silver

                End If

            Next
        Next

        PuzzleAktualisieren(False, False, False)

        PuzzleVeraendert = True

    End Sub

    ''' <summary>
    ''' Mirrors the column insert for a row below AktuellePositionY; tiles keep their column.
    ''' </summary>
    Private Sub mnu_Reihe_Click(sender As Object, e As EventArgs) Handles mnu_Reihe.Click

        PuzzleAktualisieren(False, True, False)


        Dim seite2 As Integer
        For seite As Integer = 0 To AnzahlZeilen - 1
            seite2 = seite + 1
            For spalte As Integer = 0 To AnzahlSpalten - 1
                Dim spalte2 As Integer = spalte + 1
                If seite2 > AktuellePositionY Then
                    For Each ptrObject In Panel2.Controls
                        If ptrObject.tag.position_y = seite2 And ptrObject.tag.position_X = spalte2 And ptrObject.tag.veraendert = False Then

                            ' NeueY = seite2 * height places row r at row r + 1's slot. Example:
                            ' height 40 moves row 3 from y 80 to y 120.
                            Dim NeueX As Integer = spalte * (GroesseX * ZoomStufe)
                            Dim NeueY As Integer = seite2 * (GroesseY * ZoomStufe)

                            ptrObject.Location = New Point(NeueX, NeueY)

                            Dim Ptr As Daten_Tag = TAG_Wechseln(ptrObject.tag, False, True, False)

                            ptrObject.tag = Nothing
                            ptrObject.tag = Ptr
                            ptrObject.tag.veraendert = True
                            Exit For

                        End If
                    Next
                End If
            Next

        Next
        ' Raised before the fill loop so that j can reach AktuellePositionY + 1 when the cursor is
        ' on the last row.
        AnzahlZeilen += 1
        txt_Gesamt.Text = "S " & AnzahlSpalten & "  -  Z  " & AnzahlZeilen

        For j As Integer = 1 To AnzahlZeilen
            For i As Integer = 1 To AnzahlSpalten

                If j = AktuellePositionY + 1 Then
                    Dim neuerPanel As New Panel


                    neuerPanel.Tag = New Daten_Tag()
                    neuerPanel.Tag.position_X = i
                    neuerPanel.Tag.position_Y = j
                    neuerPanel.Tag.name = ""

                    neuerPanel.Name = "Kachel"
                    neuerPanel.BackColor = Color.Silver
                    neuerPanel.Location = New Point((i - 1) * (GroesseX * ZoomStufe), (j - 1) * (GroesseY * ZoomStufe))
                    neuerPanel.Size = New Point(GrBerechnen(GroesseX, ZoomStufe), GrBerechnen(GroesseY, ZoomStufe))
                    neuerPanel.Parent = Panel2
                    AddHandler neuerPanel.MouseUp, AddressOf AKTION_BUTTON_MOUSEUP
                    AddHandler neuerPanel.MouseDown, AddressOf AKTION_BUTTON_MOUSEDOWN
                    neuerPanel.BackgroundImage = bt_Farbspender.BackgroundImage
                    neuerPanel.BackgroundImageLayout = ImageLayout.Stretch
                    neuerPanel.Tag.FarbeHintergrund = Color.Silver

                End If

            Next
        Next

        PuzzleAktualisieren(False, False, False)

        PuzzleVeraendert = True


    End Sub

    ''' <summary>
    ''' The context-menu entries reuse the menu handlers and pass no sender or event data.
    ''' </summary>
    Private Sub ctx_Kopieren_Click(sender As Object, e As EventArgs) Handles ctx_Kopieren.Click
        mnu_Kopieren_Click(Nothing, Nothing)
    End Sub

    Private Sub ctx_Ausschneiden_Click(sender As Object, e As EventArgs) Handles ctx_Ausschneiden.Click
        mnu_Ausschneiden_Click(Nothing, Nothing)
    End Sub

    Private Sub ctx_Einfuegen_Click(sender As Object, e As EventArgs) Handles ctx_Einfuegen.Click

        mnu_Einfügen_Click(Nothing, Nothing)

    End Sub

    Private Sub ctx_Loeschen_Click(sender As Object, e As EventArgs) Handles ctx_Loeschen.Click
        mnu_Loeschen_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Deleting does not remove controls. Red-marked tiles are reset to blank tiles that keep their
    ''' grid position.
    ''' </summary>
    Private Sub mnu_Loeschen_Click(sender As Object, e As EventArgs) Handles mnu_Loeschen.Click

        ListezuLoeschen.Clear()

        'Suchen welche Elemente auf dem Panel Rot unterlegt sind
        frm_Elemente.Hide()
        frm_Info.Hide()

        ' The prompt text and title come from ListeTexte. On No, nothing changes, but the side
        ' forms are still shown again below.
        If MsgBox(ListeTexte(1), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then


            Dim ptrneu
            For i1 As Integer = 1 To AnzahlZeilen
                For i2 As Integer = 1 To AnzahlSpalten

                    For i As Integer = 0 To Panel2.Controls.Count - 1
                        ptrneu = Panel2.Controls(i)

                        ' Per grid position, only the first red control found is collected.
                        If ptrneu.tag.position_x = i2 And ptrneu.tag.position_y = i1 And ptrneu.backcolor = Color.Red Then
                            ListezuLoeschen.Add(ptrneu)
                            Exit For

                        End If
                    Next


                Next
            Next
            Dim ptr2
            For Each ptr In ListezuLoeschen
                For i1 As Integer = 0 To Panel2.Controls.Count - 1

                    ptr2 = Panel2.Controls.Item(i1)
                    ' Looks the position up again and resets the first control there with that
                    ' position.
                    If ptr2.tag.position_x = ptr.tag.position_x And ptr2.tag.position_y = ptr.tag.position_y Then
                        ptr2.backgroundimage = bt_Farbspender.BackgroundImage

                        ' A fresh Daten_Tag drops all earlier tile data except the position and
                        ' the silver background. Its other fields start at their defaults.
                        Dim mytag As New Daten_Tag
                        mytag.Position_X = ptr2.tag.position_x
                        mytag.Position_Y = ptr2.tag.position_y

                        mytag.FarbeHintergrund = Color.Silver
                        ptr2.tag = mytag

                        Exit For

                    End If

                Next
            Next
            PuzzleAktualisieren(False, False, False)

            PuzzleVeraendert = True
        End If
        ' frm_Elemente comes back only when neither _Sonstiges nor _KomplettZuordnen is set;
        ' frm_Info is always shown again.
        If Not _Sonstiges And Not _KomplettZuordnen Then
            frm_Elemente.Show()
        End If

        frm_Info.Show()
        Focus()
        ' Clears any pending shift state so the next click does not act as a shift-click.
        If _ShiftGedrueckt = True Then _ShiftGedrueckt = False


    End Sub

End Class
