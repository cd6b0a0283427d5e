' Part of the main form: it maps a switch icon and its track record to the labels of its switch
' positions, and keeps the drawing panel and the two tool windows in step with the window state.
' It also steps the zoom level between 1 and 3 and re-lays every placed element, and it handles
' exit, copy and cut. ZoomStufe is shared by both zoom buttons, which enable and disable each
' other at the limits. ListeZuKopieren, ausgeschnitten and EtwasKopiert are set by copy and cut,
' and PuzzleVeraendert decides whether exit offers to save.
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports Tracks.Tracks
Imports Tracks
Imports Builder


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Funktionalität"

    Function Auswerten(ByVal _Gleis As Integer, ByVal _Woher As Integer) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Searches Liste_Gleise for tracks whose Key_ID equals _ID and fills label slots for them:
    ''' slot 0 for the Fahrt track, slot 1 for Abzweig, and slot 2 for KoAbzweig on three-way icons.
    ''' Slot 3 is set only for icons 24 and 25. If no track matches, the result is an empty list; if
    ''' a track matches but no rule fits, the result is four empty strings.
    ''' </summary>
    Function SwitchSetZuordnen(ByVal _IconID As Integer, _Verdreht As Boolean, ByVal _ID As Integer, ByVal _G1 As Integer, ByVal _G2 As Integer, ByVal _G3 As Integer, ByVal _G4 As Integer) As List(Of String)
        Dim Ergebnis As New List(Of String)
        ' Four empty strings up front keep the index assignments below in range.
        Dim _W As New List(Of String)
        ' Aus Ordnung Erst Fahrtweg Dann bedient Weiche A 
        _W.Add("")
        _W.Add("")
        _W.Add("")
        _W.Add("")


        For Each _Gleis As Daten_Gleis In Liste_Gleise
            If _Gleis.Key_ID = _ID Then
                ' Example for icon 40 with _G2 = 5 and _G3 = 7: Fahrt 5 and Abzweig 7 gives "-C",
                ' "-B", "", "", and Fahrt 7 and Abzweig 5 swaps the first two. If _G2 = _G3, both
                ' lines can match and the second one wins.
                If _IconID = 40 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-C" : _W(1) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-B" : _W(1) = "-C"

                End If

                If _IconID = 41 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-B" : _W(1) = "-A"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-A" : _W(1) = "-B"

                End If

                If _IconID = 42 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-A" : _W(1) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-B" : _W(1) = "-A"

                End If

                If _IconID = 43 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-B" : _W(1) = "-C"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-C" : _W(1) = "-B"

                End If

                ' Icons 12, 14, 17 and 20 put the dash after the letter; the other two-way icons
                ' put it before.
                If _IconID = 12 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "B-" : _W(1) = "A-"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "A-" : _W(1) = "B-"

                End If

                If _IconID = 13 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-C" : _W(1) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-B" : _W(1) = "-C"

                End If

                If _IconID = 14 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "A-" : _W(1) = "B-"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "B-" : _W(1) = "A-"
                End If
                If _IconID = 15 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-B" : _W(1) = "-C"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-C" : _W(1) = "-B"

                End If
                If _IconID = 16 Then

                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-C" : _W(1) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-B" : _W(1) = "-C"
                End If
                If _IconID = 17 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "B-" : _W(1) = "A-"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "A-" : _W(1) = "B-"

                End If
                If _IconID = 18 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-A" : _W(1) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-B" : _W(1) = "-A"

                End If
                If _IconID = 19 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-B" : _W(1) = "-C"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-C" : _W(1) = "-B"

                End If
                If _IconID = 20 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "B-" : _W(1) = "A-"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "A-" : _W(1) = "B-"

                End If
                If _IconID = 21 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) Then _W(0) = "-B" : _W(1) = "-C"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) Then _W(0) = "-C" : _W(1) = "-B"

                End If

                ' Three-way icons need Fahrt, Abzweig and KoAbzweig to match one of the six orders
                ' of _G2, _G3 and _G4. For example, Fahrt = _G4, Abzweig = _G2 and KoAbzweig = _G3
                ' gives "-D", "-C", "-B", "".
                If _IconID = 22 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) And (_Gleis.KoAbzweig = _G4) Then _W(0) = "-C" : _W(1) = "-B" : _W(2) = "-D"
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G4) And (_Gleis.KoAbzweig = _G3) Then _W(0) = "-C" : _W(1) = "-D" : _W(2) = "-B"

                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G4) And (_Gleis.KoAbzweig = _G2) Then _W(0) = "-B" : _W(1) = "-D" : _W(2) = "-C"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) And (_Gleis.KoAbzweig = _G4) Then _W(0) = "-B" : _W(1) = "-C" : _W(2) = "-D"

                    If (_Gleis.Fahrt = _G4) And (_Gleis.Abzweig = _G2) And (_Gleis.KoAbzweig = _G3) Then _W(0) = "-D" : _W(1) = "-C" : _W(2) = "-B"
                    If (_Gleis.Fahrt = _G4) And (_Gleis.Abzweig = _G3) And (_Gleis.KoAbzweig = _G2) Then _W(0) = "-D" : _W(1) = "-B" : _W(2) = "-C"
                End If

                If _IconID = 23 Then
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G3) And (_Gleis.KoAbzweig = _G4) Then _W(0) = "-B" : _W(1) = "-C" : _W(2) = "-A"
                    If (_Gleis.Fahrt = _G2) And (_Gleis.Abzweig = _G4) And (_Gleis.KoAbzweig = _G3) Then _W(0) = "-B" : _W(1) = "-A" : _W(2) = "-C"

                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G4) And (_Gleis.KoAbzweig = _G2) Then _W(0) = "-C" : _W(1) = "-A" : _W(2) = "-B"
                    If (_Gleis.Fahrt = _G3) And (_Gleis.Abzweig = _G2) And (_Gleis.KoAbzweig = _G4) Then _W(0) = "-C" : _W(1) = "-B" : _W(2) = "-A"

                    If (_Gleis.Fahrt = _G4) And (_Gleis.Abzweig = _G2) And (_Gleis.KoAbzweig = _G3) Then _W(0) = "-A" : _W(1) = "-B" : _W(2) = "-C"
                    If (_Gleis.Fahrt = _G4) And (_Gleis.Abzweig = _G3) And (_Gleis.KoAbzweig = _G2) Then _W(0) = "-A" : _W(1) = "-C" : _W(2) = "-B"
                End If


                ' Icons 24 and 25 ignore the track's Fahrt and Abzweig and give identical fixed
                ' pairs. _Verdreht only swaps slots 0 and 2 (BC and AD).
                If _Verdreht = False Then
                    If _IconID = 24 Then
                        _W(0) = "BC"
                        _W(1) = "BD"
                        _W(2) = "AD"
                        _W(3) = "AC"
                    End If
                    If _IconID = 25 Then
                        _W(0) = "BC"
                        _W(1) = "BD"
                        _W(2) = "AD"
                        _W(3) = "AC"
                    End If
                End If
                If _Verdreht = True Then
                    If _IconID = 24 Then
                        _W(0) = "AD"
                        _W(1) = "BD"
                        _W(2) = "BC"
                        _W(3) = "AC"
                    End If
                    If _IconID = 25 Then
                        _W(0) = "AD"
                        _W(1) = "BD"
                        _W(2) = "BC"
                        _W(3) = "AC"
                    End If
                End If

                ' Ergebnis becomes the same list as _W. If several tracks share _ID, each later
                ' match overwrites the slots it sets.
                Ergebnis = _W

            End If

        Next

        Return Ergebnis

    End Function

#End Region

#Region "Events Form"

    ''' <summary>
    ''' Panel1 is laid out on every resize, even in Startmodus, which only holds back the tool
    ''' window changes. frm_Info returns on any restore or maximize, but frm_Elemente returns only
    ''' while neither _Sonstiges nor _KomplettZuordnen is set.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Panel1.Left = 0
        Panel1.Top = MenuStrip1.Height + ToolStrip1.Height + 50
        Panel1.Width = Width - 30
        If Me.WindowState = FormWindowState.Minimized And Not Startmodus Then
            frm_Info.Visible = False
            frm_Elemente.Visible = False
        ElseIf Me.WindowState = FormWindowState.Maximized And Not Startmodus Then
            frm_Info.Visible = True
            If _Sonstiges = False And _KomplettZuordnen = False Then frm_Elemente.Visible = True
        ElseIf Me.WindowState = FormWindowState.Normal And Not Startmodus Then
            frm_Info.Visible = True
            If _Sonstiges = False And _KomplettZuordnen = False Then frm_Elemente.Visible = True
        End If
    End Sub
#End Region


#Region "Zeilen- und Spalten hinzufügen"


    ''' <summary>
    ''' Both context entries reuse the menu handlers with Nothing as sender and args, so those
    ''' handlers must not rely on either.
    ''' </summary>
    Private Sub ctx_SpalteHinzu_Click(sender As Object, e As EventArgs) Handles ctx_SpalteHinzu.Click
        mnu_Spalte_Click(Nothing, Nothing)
    End Sub

    Private Sub ctx_ZeileHinzu_Click(sender As Object, e As EventArgs) Handles ctx_ZeileHinzu.Click
        mnu_Reihe_Click(Nothing, Nothing)
    End Sub

#End Region

#Region "Events Menütbar"

    ''' <summary>
    ''' Each control in Panel2 is placed from the grid cell in its Tag (Position_x, Position_y) and
    ''' the base sizes GroesseX and GroesseY, via PosBerechnen and GrBerechnen. Item is late bound,
    ''' so every Tag needs those members.
    ''' </summary>
    Private Sub IC_Vergroessern_Click(sender As Object, e As EventArgs) Handles IC_Vergroessern.Click
        Dim _Loc As Point, _Size As Point
        Dim i As Integer

        ZoomStufe += 1
        IC_Verkleinern.Enabled = True
        Dim Item

        ' Layout is only redone for levels 1 to 3. At 3 this button is disabled below, so the
        ' buttons cannot step past it.
        If ZoomStufe > 0 And ZoomStufe <= 3 Then

            For i = 0 To Panel2.Controls.Count - 1
                Item = Panel2.Controls(i)
                _Loc = New Point(PosBerechnen(CInt(Item.tag.Position_x), GroesseX, CInt(ZoomStufe)), PosBerechnen(CInt(Item.tag.Position_y), GroesseY, CInt(ZoomStufe)))
                _Size = New Point(GrBerechnen(GroesseX, CInt(ZoomStufe)), GrBerechnen(GroesseY, CInt(ZoomStufe)))
                Item.location = _Loc
                Item.size = _Size

            Next
        End If


        If ZoomStufe = 3 Then
            IC_Vergroessern.Enabled = False
        End If
        If ZoomStufe > 1 Then
            IC_Verkleinern.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' For example, from level 2 the level becomes 1, every control is relaid for level 1, zoom in
    ''' is re-enabled and zoom out is disabled.
    ''' </summary>
    Private Sub IC_Verkleinern_Click(sender As Object, e As EventArgs) Handles IC_Verkleinern.Click
        Dim _Loc As Point, _Size As Point

        Dim i As Integer

        ZoomStufe -= 1

        Dim Item

        If ZoomStufe >= 1 Then

            For i = 0 To Panel2.Controls.Count - 1
                Item = Panel2.Controls(i)
                _Loc = New Point(PosBerechnen(CInt(Item.tag.Position_x), GroesseX, CInt(ZoomStufe)), PosBerechnen(CInt(Item.tag.Position_y), GroesseY, CInt(ZoomStufe)))
                _Size = New Point(GrBerechnen(GroesseX, CInt(ZoomStufe)), GrBerechnen(GroesseY, CInt(ZoomStufe)))
                Item.location = _Loc
                Item.size = _Size
            Next
        End If

        If ZoomStufe < 3 Then
            IC_Vergroessern.Enabled = True
        End If

        If ZoomStufe = 1 Then
            IC_Verkleinern.Enabled = False
        End If

    End Sub

#End Region

#Region "Events Menüs"
    ''' <summary>
    ''' Stops the external video tool, offers to save, then disposes the form and calls End, which
    ''' stops the program at once without further form events.
    ''' </summary>
    Private Sub mnu_Beenden_Click(sender As Object, e As EventArgs) Handles mnu_Beenden.Click
        'Zunächst Videowidget beenden, falls es noch läuft
        Dim all As Process() = Process.GetProcesses
        For Each item As Process In all
            ' Only the first process with this name is killed. A process that ended after
            ' GetProcesses has no name under Mono and is skipped.
            Try
                If item.ProcessName = "VideoWizzard" Then
                    item.Kill()
                    Exit For
                End If
            Catch ex As InvalidOperationException
            End Try
        Next
        '--Programm-Beenden

        If PuzzleVeraendert Then
            ' The yes/no prompt takes its text and title from ListeTexte(8) and ListeTexte(4). Yes
            ' saves through the save handler; No exits unsaved.
            frm_Info.Hide()
            frm_Elemente.Hide()
            If MsgBox(ListeTexte(8), vbYesNo, ListeTexte(4)) = vbYes Then
                mnu_Speichern_Click(Nothing, Nothing)
            End If
        End If
        ' Disposed first, so that Mono's finalizers after End find no tool strip to lay out.
        Me.Dispose()
        End

    End Sub


    ''' <summary>
    ''' Fills ListeZuKopieren with the controls themselves: green or AliceBlue ones only at the
    ''' current cell, and red ones wherever they are. A control has one back color, so none is added
    ''' twice. Afterwards the view is refreshed, the cut flag is cleared and EtwasKopiert is set.
    ''' </summary>
    Private Sub mnu_Kopieren_Click(sender As Object, e As EventArgs) Handles mnu_Kopieren.Click


        ListeZuKopieren.Clear()

        For Each pic As Object In Panel2.Controls
            If (pic.tag.position_x = AktuellePositionX) And (pic.tag.position_y = AktuellePositionY) And (pic.backcolor = Color.Green) Then
                ListeZuKopieren.Add(pic)
            End If

            If (pic.tag.position_x = AktuellePositionX) And (pic.tag.position_y = AktuellePositionY) And (pic.backcolor = Color.AliceBlue) Then
                ListeZuKopieren.Add(pic)
            End If

            If (pic.backcolor = Color.Red) Then
                ListeZuKopieren.Add(pic)
            End If

        Next

        PuzzleAktualisieren(False, False, False)
        ausgeschnitten = False
        EtwasKopiert = True
        If _ShiftGedrueckt Then _ShiftGedrueckt = False

    End Sub

    Private Sub mnu_Ausschneiden_Click(sender As Object, e As EventArgs) Handles mnu_Ausschneiden.Click

        ' ausgeschnitten must be set after the copy call, because copy resets it to False.
        mnu_Kopieren_Click(Nothing, Nothing)
        ausgeschnitten = True

    End Sub

#End Region


End Class
