' Menu, context-menu and toolbar handlers of the main form that edit a grid of controls held in
' Panel2. Deleting a row hides frm_Elemente and frm_Info, refuses when only three rows remain, and
' asks for confirmation. On yes it disposes the controls of row AktuellePositionY, then gives each
' control below a new tag from TAG_Wechseln and recomputes its location and size from GroesseX,
' GroesseY and ZoomStufe. The form-level state AnzahlZeilen, AktuellePositionY and
' PuzzleVeraendert is updated. The context and toolbar handlers forward to the menu handlers with
' Nothing, so those targets get no sender or event arguments.
Imports System.Drawing.Drawing2D.LinearGradientBrush
Imports System.Linq
Imports Microsoft.Win32
Imports System.Threading.Thread
Imports System.Math
Imports System.Data.OleDb
Imports System.Xml.Linq
Imports System.Drawing.Image
Imports System.Runtime.InteropServices
Imports Tracks

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#End Region

#Region "Menüleiste"

    '    ----- Löschen -----
    Private Sub mnu_mR_loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_mR_loeschen.Click

        Dim o_Ctrl As Object
        Dim X As Integer
        Dim i_Neu_X As Integer
        Dim i_Neu_y As Integer

        frm_Elemente.Hide()
        frm_Info.Hide()

        ' Three rows is the floor, so no grid can go below three rows; the message and caption
        ' come from ListeTexte.
        If AnzahlZeilen = 3 Then                'Bei nur 3 Zeilen soll eine Zeilenlöschung nicht erlaubt sein
            MsgBox(ListeTexte(2), MsgBoxStyle.Information, ListeTexte(3))
            ' frm_Elemente reappears only when neither _Sonstiges nor _KomplettZuordnen is set,
            ' while frm_Info is always shown again; the same rule closes the handler.
            If _Sonstiges = False And _KomplettZuordnen = False Then
                frm_Elemente.Show()
            End If
            frm_Info.Show()
            Exit Sub
        End If
        ' This refresh runs with its second flag set before the question is asked; both answers
        ' then refresh with all flags False.
        PuzzleAktualisieren(False, True, False)

        If MsgBox(ListeTexte(1), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then

            ' Tag members are reached late-bound, so every control in Panel2 must carry a tag
            ' exposing position_Y, zuloeschen and veraendert.
            For Each o_Ctrl In Panel2.Controls                  'Zeile im Bild zum Löschen kennzeichnen
                If o_Ctrl.tag.position_Y = AktuellePositionY Then
                    o_Ctrl.tag.zuloeschen = True
                End If
            Next

            ' Disposing removes a control from the collection, so X -= 1 makes the next pass
            ' re-check the same index, which now holds the following control. The bound Count - 1
            ' is fixed at loop start, so after removals the last indexes lie past the end, and the
            ' empty Catch absorbs those exceptions.
            For X = 0 To Panel2.Controls.Count - 1      'Zeile im Bild löschen
                Try
                    If Panel2.Controls(X).Tag.zuloeschen = True Then
                        Panel2.Controls(X).Dispose()
                        X -= 1
                    End If
                Catch : End Try
            Next
            ' Only controls below the deleted row that are not yet marked veraendert are shifted.
            For Each o_Ctrl In Panel2.Controls              'Koordinaten in den Daten aktualisieren
                If o_Ctrl.tag.position_Y > AktuellePositionY And o_Ctrl.tag.veraendert = False And o_Ctrl.tag.zuloeschen = False Then
                    Dim Element_neu As Daten_Tag = TAG_Wechseln(o_Ctrl.tag, False, False, False)
                    o_Ctrl.tag = Nothing
                    o_Ctrl.tag = Element_neu
                    ' Positions are 1-based; with Position_X 3, Position_Y 4, GroesseX and
                    ' GroesseY 40 and ZoomStufe 2 the control lands at (160, 240).
                    i_Neu_X = (Element_neu.Position_X - 1) * (GroesseX * ZoomStufe)
                    i_Neu_y = (Element_neu.Position_Y - 1) * (GroesseY * ZoomStufe)

                    o_Ctrl.Location = New Point(i_Neu_X, i_Neu_y)
                    o_Ctrl.Size = New Point(GrBerechnen(GroesseX, ZoomStufe), GrBerechnen(GroesseY, ZoomStufe))
                    ' Setting veraendert makes the condition above skip this control from now on.
                    o_Ctrl.tag.veraendert = True
                    o_Ctrl.tag.zuloeschen = False
                End If
            Next


            ' With 5 rows and the cursor on row 5, the cursor moves to 4 and the count drops to 4.
            If AktuellePositionY = AnzahlZeilen Then            'falls die letzte Zeile gelöscht wird, soll die veränderte Position nach oben verlegt werden
                AktuellePositionY = AktuellePositionY - 1
            End If
            AnzahlZeilen = AnzahlZeilen - 1
            ' Shows columns and rows, for example "S 6  -  Z  4".
            txt_Gesamt.Text = "S " & AnzahlSpalten & "  -  Z  " & AnzahlZeilen

            PuzzleAktualisieren(False, False, False)
            PuzzleVeraendert = True
        Else            'gleichgültig ob Ja oder Nein, die Zeile sollte wieder in Original angezeigt werden
            PuzzleAktualisieren(False, False, False)
        End If

        If _Sonstiges = False And _KomplettZuordnen = False Then
            frm_Elemente.Show()
        End If
        frm_Info.Show()
        Me.Focus()

    End Sub

    Private Sub ctx_mS_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctx_mS_Loeschen.Click
        ' Forwarding with Nothing works only because the target handlers do not use sender or e.
        mnu_mS_Loeschen_Click(Nothing, Nothing)
    End Sub

    Private Sub ctx_mR_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctx_mR_Loeschen.Click
        mnu_mR_loeschen_Click(Nothing, Nothing)

    End Sub
    Private Sub IC_mR_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_mR_Loeschen.Click
        mnu_mR_loeschen_Click(Nothing, Nothing)

    End Sub

    Private Sub IC_mS_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_mS_Loeschen.Click
        mnu_mS_Loeschen_Click(Nothing, Nothing)

    End Sub

    Private Sub IC_mS_hinzu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_mS_hinzu.Click
        ctx_SpalteHinzu_Click(Nothing, Nothing)
    End Sub

    Private Sub IC_mR_hinzu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_mR_hinzu.Click
        ctx_ZeileHinzu_Click(Nothing, Nothing)
    End Sub

    Private Sub IC_Loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Loeschen.Click
        mnu_Loeschen_Click(Nothing, Nothing)
    End Sub

    Private Sub IC_Kopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Kopieren.Click
        mnu_Kopieren_Click(Nothing, Nothing)

    End Sub

    Private Sub IC_Ausschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Ausschneiden.Click
        mnu_Ausschneiden_Click(Nothing, Nothing)

    End Sub

    Private Sub Ic_Einfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ic_Einfuegen.Click
        mnu_Einfügen_Click(Nothing, Nothing)
    End Sub

    Private Sub ctx_Zuweisung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctx_Zuweisung.Click
        mnu_Zuordnung_loeschen_Click(Nothing, Nothing)

    End Sub

    Private Sub mnu_Zuordnung_loeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Zuordnung_loeschen.Click
        ' Clears all four assignment slots in frm_Info, numbered 1 to 4.
        frm_Info.Zuordnung_Loeschen(1)
        frm_Info.Zuordnung_Loeschen(2)
        frm_Info.Zuordnung_Loeschen(3)
        frm_Info.Zuordnung_Loeschen(4)
    End Sub

    Private Sub mnu_Workshop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Workshop.Click
        ' Starts the program from the VideoWizzard folder under the startup path, minimized with
        ' focus; Wait is False, so the handler returns at once.
        Shell(Application.StartupPath & "\VideoWizzard\videoWizzard.exe", AppWinStyle.MinimizedFocus, False)
    End Sub

    Private Sub mnu_Hilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Hilfe.Click
        ' Opens the help file with whatever program is associated with .chm files; Mono hands a
        ' document to that program only through the desktop's opener.
        Dim Hilfe As String = IO.Path.Combine(Application.StartupPath, "Stellpult.chm")
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", Hilfe) Else Process.Start(Hilfe)

    End Sub
#End Region

    ''' <summary>
    ''' Left empty, so Panel2 draws only through its child controls and default painting.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

End Class
