' Repaints the puzzle cells in Panel2 around the current position. It highlights either the single
' cell at that position, its whole column or its whole row. Each cell is first reset to its stored
' background and its changed flag is cleared, so earlier highlights never linger.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Funktionen Selbstgebaut"

#Region "Sonstige"

    Sub PuzzleAktualisieren(_SpalteMarkieren As Boolean, _ReihenMarkieren As Boolean, _Tag_Veraendert As Boolean)
        txt_Status.Text = "X " & AktuellePositionX & "  -  Y " & AktuellePositionY

        ' Members are reached late-bound on each control's Tag, so every control in Panel2 needs a
        ' Tag that exposes these members.
        For Each item In Panel2.Controls
            item.backcolor = item.tag.farbeHintergrund
            item.tag.veraendert = False

            ' A single cell is highlighted only when neither column nor row marking is requested
            ' and _Tag_Veraendert is False.
            If item.tag.position_X = AktuellePositionX And item.tag.Position_Y = AktuellePositionY And _SpalteMarkieren = False And _ReihenMarkieren = False And _Tag_Veraendert = False Then
                InfoAnzeigeEinstellen(item)

                If _Sonstiges = True Then
                    item.backcolor = Color.Red
                ElseIf _Sonstiges = False And _KomplettZuordnen = True Then
                    item.backcolor = Color.Green
                ElseIf _Sonstiges = False And _KomplettZuordnen = False Then
                    item.backcolor = Color.AliceBlue
                End If
            End If


            ' Column marking matches on X alone. Red wins whenever _Sonstiges is set, otherwise
            ' Green or AliceBlue follows _KomplettZuordnen.
            If item.tag.position_X = AktuellePositionX And _SpalteMarkieren = True Then
                If _Sonstiges = True Then
                    item.backcolor = Color.Red
                ElseIf _Sonstiges = False And _KomplettZuordnen = True Then
                    item.backcolor = Color.Green
                ElseIf _Sonstiges = False And _KomplettZuordnen = False Then
                    item.backcolor = Color.AliceBlue
                End If
            End If


            ' When both marking flags are set, the crossing cell satisfies both tests and gets the
            ' same colour.
            If item.tag.position_Y = AktuellePositionY And _ReihenMarkieren = True Then
                If _Sonstiges = True Then
                    item.backcolor = Color.Red
                ElseIf _Sonstiges = False And _KomplettZuordnen = True Then
                    item.backcolor = Color.Green
                ElseIf _Sonstiges = False And _KomplettZuordnen = False Then
                    item.backcolor = Color.AliceBlue
                End If
            End If

        Next
    End Sub

#End Region

#End Region

End Class
