' Shows a window of image tiles spread over four tabs, one tab for each Layer value (1 to 4) of
' the entries in ListeBilder, and tracks which tile the user has picked. On load each entry
' becomes a clickable Panel placed on its tab's grid, with a Daten_Panel in its Tag. Clicking a
' tile paints it red and puts its bitmap into the shared IMG. Switching tabs sets the shared Layer
' and other shared fields, recolours E1_0 to E4_0 on frm_Info, and restores IMG from whichever
' tile on the new tab is still red. A red background is how each tab keeps its selection.
Imports Tracks.Tracks
Imports Builder


Public Class frm_Elemente
    ''' <summary>
    ''' Holds one tile's values. An instance sits in each tile Panel's Tag, and AKTION_BUTTON reads
    ''' Bild from it late-bound.
    ''' </summary>
    Public Class Daten_Panel
        Public IconID As Integer
        Public Layer As Integer
        Public Bild As Bitmap
    End Class
    ''' <summary>
    ''' Owner-draws each tab header. The selected tab gets a background colour chosen by index 0 to
    ''' 3 with yellow text; every unselected tab gets light gray with black text. A selected tab
    ''' with an index above 3 matches no branch and is left unpainted.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        'Selektiertes TabPage
        'Get a reference to the current tabPage
        Dim tp As TabPage = TabControl1.TabPages(e.Index) 'Get the paint tools 
        Dim g As Graphics = e.Graphics
        Dim br As Brush
        'Text format for the tab 
        Dim sf As New StringFormat()
        ' Text box moved down 2 px and shortened by the same amount, so the centred title sits
        ' slightly below the tab's own bounds.
        Dim r As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)

        sf.Alignment = StringAlignment.Center
        Dim strTitle As String = tp.Text

        If TabControl1.SelectedIndex = e.Index Then


            If e.Index = 0 Then

                br = New SolidBrush(Color.LightSlateGray)
                'Tab background 
                g.FillRectangle(br, e.Bounds)
                br = New SolidBrush(Color.Yellow)
                g.DrawString(strTitle, TabControl1.Font, br, r, sf)
            ElseIf e.Index = 1 Then
                br = New SolidBrush(Color.SteelBlue)
                'Tab background 
                g.FillRectangle(br, e.Bounds)
                br = New SolidBrush(Color.Yellow)
                g.DrawString(strTitle, TabControl1.Font, br, r, sf)
            ElseIf e.Index = 2 Then
                br = New SolidBrush(Color.DarkCyan)
                'Tab background 
                g.FillRectangle(br, e.Bounds)
                br = New SolidBrush(Color.Yellow)
                g.DrawString(strTitle, TabControl1.Font, br, r, sf)
            ElseIf e.Index = 3 Then
                br = New SolidBrush(Color.Maroon)
                'Tab background 
                g.FillRectangle(br, e.Bounds)
                br = New SolidBrush(Color.Yellow)
                g.DrawString(strTitle, TabControl1.Font, br, r, sf)
            End If
        Else
            br = New SolidBrush(Color.LightGray)
            'Tab background 
            g.FillRectangle(br, e.Bounds)
            br = New SolidBrush(Color.Black)
            g.DrawString(strTitle, TabControl1.Font, br, r, sf)
        End If

    End Sub

    ''' <summary>
    ''' Builds all tiles once and sets Layer to 1. Tiles for every layer exist from then on and are
    ''' never rebuilt or removed.
    ''' </summary>
    Private Sub frm_Elemente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Func As New Funktionen
        ' Window and tab captions, plus one tooltip shared by all four pages, come by fixed index
        ' from the language file in the startup folder.
        ListeTexte = Func.Language_Datei_Lesen(Application.StartupPath & "\MelbeTec.lng")
        Me.Text = ListeTexte(79)
        ToolTip1.SetToolTip(TabPage1, ListeTexte(96))
        ToolTip1.SetToolTip(TabPage2, ListeTexte(96))
        ToolTip1.SetToolTip(TabPage3, ListeTexte(96))
        ToolTip1.SetToolTip(TabPage4, ListeTexte(96))
        TabPage1.Text = ListeTexte(80)
        TabPage2.Text = ListeTexte(81)
        TabPage3.Text = ListeTexte(82)
        TabPage4.Text = ListeTexte(140)
        ' Puts this window's right edge against frm_Info's left edge.
        Me.Left = frm_Info.Left - Me.Width
        Me.Top = 100
        Dim iy As Integer
        Dim ix As Integer
        Dim X1, Y1, Pos_X, Pos_Y As Integer
        ' Each grid cell is 70 px. X1 is 1, so dividing by X1 leaves the full 70 px. Y1 is not
        ' used in positioning.
        iy = 70 'Höhe jeder Kachel
        ix = 70 'Breite jeder Kachel
        X1 = 1 'Startposition der Kachel
        Y1 = 5 * iy
        Pos_X = 0
        Pos_Y = 0
        ' Each entry goes to the tab that matches its Layer. An entry with any other Layer gets a
        ' Panel that is never parented, so it never appears.
        For Each x In ListeBilder
            Dim NeueKachel As New Panel
            If x.Layer = 1 Then
                With NeueKachel
                    .Name = "Kachel"
                    .BackColor = Color.LightGray
                    ' Gruppe picks the row and Position the column. Example: Gruppe 2, Position 3
                    ' gives Pos_Y = 2*70+3 = 143 and Pos_X = 3*70+3 = 213, with a 67x67 size that
                    ' leaves a 3 px gap between cells.
                    Pos_Y = x.Gruppe * (ix / X1) + 3
                    Pos_X = x.Position * (iy / X1) + 3
                    .Location = New Point(Pos_X, Pos_Y)
                    .Size = New Point((iy / X1) - 3, (ix / X1) - 3)
                    .Parent = Me.TabPage1
                    .Tag = New Daten_Panel
                    .Tag.IconId = x.IconID
                    .Tag.Bild = x.Bild
                    .Tag.Layer = x.Layer
                    ' MakeTransparent changes the ListeBilder bitmap itself. Its silver pixels
                    ' become transparent, so the panel's BackColor shows through, and that is how
                    ' the red selection shows around the icon.
                    x.Bild.MakeTransparent(Color.Silver)
                    .BackgroundImage = x.Bild
                    .BackgroundImageLayout = ImageLayout.Stretch
                    ToolTip1.SetToolTip(NeueKachel, x.ToolTip)
                    ' Every tile shares one handler, and the sender identifies which tile was
                    ' clicked.
                    AddHandler .Click, AddressOf Me.AKTION_BUTTON

                End With
            ElseIf x.Layer = 2 Then
                With NeueKachel
                    .Name = "Kachel"
                    .BackColor = Color.LightGray
                    Pos_Y = x.Gruppe * (ix / X1) + 3
                    Pos_X = x.Position * (iy / X1) + 3
                    .Location = New Point(Pos_X, Pos_Y)
                    .Size = New Point((iy / X1) - 3, (ix / X1) - 3)
                    .Parent = Me.TabPage2
                    .Tag = New Daten_Panel
                    .Tag.IconId = x.IconID
                    .Tag.Bild = x.Bild
                    .Tag.Layer = x.Layer
                    x.Bild.MakeTransparent(Color.Silver)
                    .BackgroundImage = x.Bild
                    .BackgroundImageLayout = ImageLayout.Stretch
                    ToolTip1.SetToolTip(NeueKachel, x.ToolTip)
                    AddHandler .Click, AddressOf Me.AKTION_BUTTON
                End With
            ElseIf x.Layer = 3 Then
                ' On layers 3 and 4, an entry with IconID 99 gets no tile.
                If x.IconID = 99 Then Continue For
                With NeueKachel
                    .Name = "Kachel"
                    .BackColor = Color.LightGray
                    Pos_Y = x.Gruppe * (ix / X1) + 3
                    Pos_X = x.Position * (iy / X1) + 3
                    .Location = New Point(Pos_X, Pos_Y)
                    .Size = New Point((iy / X1) - 3, (ix / X1) - 3)
                    .Parent = Me.TabPage3
                    .Tag = New Daten_Panel
                    .Tag.IconId = x.IconID
                    x.Bild.MakeTransparent(Color.Silver)
                    .Tag.Bild = x.Bild
                    .Tag.Layer = x.Layer
                    .BackgroundImage = x.Bild
                    .BackgroundImageLayout = ImageLayout.Stretch
                    ToolTip1.SetToolTip(NeueKachel, x.ToolTip)
                    AddHandler .Click, AddressOf Me.AKTION_BUTTON
                End With
            ElseIf x.Layer = 4 Then
                If x.IconID = 99 Then Continue For
                With NeueKachel
                    .Name = "Kachel"
                    .BackColor = Color.LightGray
                    Pos_Y = x.Gruppe * (ix / X1) + 3
                    Pos_X = x.Position * (iy / X1) + 3
                    .Location = New Point(Pos_X, Pos_Y)
                    .Size = New Point((iy / X1) - 3, (ix / X1) - 3)
                    .Parent = Me.TabPage4
                    .Tag = New Daten_Panel
                    .Tag.IconId = x.IconID
                    x.Bild.MakeTransparent(Color.Silver)
                    .Tag.Bild = x.Bild
                    .Tag.Layer = x.Layer
                    .BackgroundImage = x.Bild
                    .BackgroundImageLayout = ImageLayout.Stretch
                    ToolTip1.SetToolTip(NeueKachel, x.ToolTip)
                    AddHandler .Click, AddressOf Me.AKTION_BUTTON
                End With
            End If

        Next
        ' Starts on layer 1, so the first tile click clears TabPage1's tiles.
        Layer = 1
    End Sub
    ''' <summary>
    ''' Clicked tile: first resets every tile on the page chosen by the shared Layer to light gray,
    ''' then marks the sender red and copies its Bild into IMG. If Layer does not match the tab the
    ''' tile is on, that tab's earlier red tile is not cleared.
    ''' </summary>
    Public Sub AKTION_BUTTON(ByVal sender As Object, ByVal e As System.EventArgs)
        If Layer = 1 Then

            For i = 0 To Me.TabPage1.Controls.Count - 1

                ' Only controls whose Name contains "Kachel" are reset. The assignment to Panel
                ' relies on each such control being a tile Panel.
                If Me.TabPage1.Controls.Item(i).Name.contains("Kachel") Then

                    Dim x As Panel = TabPage1.Controls.Item(i)


                    x.BackColor = Color.LightGray
                End If

            Next
        End If
        If Layer = 2 Then

            For i = 0 To Me.TabPage2.Controls.Count - 1

                If Me.TabPage2.Controls.Item(i).Name.contains("Kachel") Then

                    Dim x As Panel = TabPage2.Controls.Item(i)


                    x.BackColor = Color.LightGray
                End If

            Next
        End If
        If Layer = 3 Then

            For i = 0 To Me.TabPage3.Controls.Count - 1

                If Me.TabPage3.Controls.Item(i).Name.contains("Kachel") Then

                    Dim x As Panel = TabPage3.Controls.Item(i)


                    x.BackColor = Color.LightGray
                End If

            Next
        End If
        If Layer = 4 Then

            For i = 0 To Me.TabPage4.Controls.Count - 1

                If Me.TabPage4.Controls.Item(i).Name.contains("Kachel") Then

                    Dim x As Panel = TabPage4.Controls.Item(i)


                    x.BackColor = Color.LightGray
                End If

            Next
        End If
        ' Late-bound access: sender must be a tile Panel whose Tag is a Daten_Panel.
        sender.backcolor = Color.Red
        IMG = sender.Tag.Bild

    End Sub

    ''' <summary>
    ''' Handles both Click and SelectedIndexChanged, so it can run twice for one switch. Each
    ''' assignment gives the same result when repeated.
    ''' </summary>
    Public Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click, TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
                Layer = 1
                IMG = Nothing
                frm_Info.E1_0.BackColor = Color.Red
                frm_Info.E2_0.BackColor = Color.Silver
                frm_Info.E3_0.BackColor = Color.Silver
                frm_Info.E4_0.BackColor = Color.Silver
                ' Restores IMG from the page's red tile. If several tiles are red, the last one in
                ' control order wins. If none is red, IMG stays Nothing.
                For Each x In TabPage1.Controls
                    Select Case x.backcolor
                        Case Color.Red
                            IMG = x.backgroundimage
                    End Select
                Next
                ' _LetzterReiter is set to 0 and 1 for the first two tabs and to 4 for the fourth
                ' tab. The third tab leaves it unchanged.
                _LetzterReiter = 0
                _Info_Was = 1
            Case 1
                Layer = 2
                IMG = Nothing
                frm_Info.E1_0.BackColor = Color.Red
                frm_Info.E2_0.BackColor = Color.Silver
                frm_Info.E3_0.BackColor = Color.Silver
                frm_Info.E4_0.BackColor = Color.Silver
                For Each x In TabPage2.Controls
                    Select Case x.backcolor
                        Case Color.Red
                            IMG = x.backgroundimage
                    End Select
                Next
                _LetzterReiter = 1
                _Info_Was = 1
            Case 2
                ' The third tab alone keeps the frm_Info colours from before the restore loop and
                ' sets them afterwards.
                Layer = 3
                _LayerZuordnung = 3
                IMG = Nothing
                For Each x In TabPage3.Controls
                    Select Case x.backcolor
                        Case Color.Red
                            IMG = x.backgroundimage
                    End Select
                Next
                ' _Info_Was is set to -1 here, so the check below takes the Else branch.
                ' _Info_Was_Sig (1 to 3) then decides which of E2_0, E3_0 or E4_0 turns red and
                ' what _PosSigInPuzzle becomes. Any other value leaves the frm_Info colours and
                ' _PosSigInPuzzle as they were.
                _Info_Was = -1
                If _Info_Was = 1 Then
                    frm_Info.E1_0.BackColor = Color.Red
                    frm_Info.E2_0.BackColor = Color.Silver
                    frm_Info.E3_0.BackColor = Color.Silver
                    frm_Info.E4_0.BackColor = Color.Silver
                Else
                    If _Info_Was_Sig = 1 Then
                        frm_Info.E1_0.BackColor = Color.Silver
                        frm_Info.E2_0.BackColor = Color.Red
                        frm_Info.E3_0.BackColor = Color.Silver
                        frm_Info.E4_0.BackColor = Color.Silver
                        _PosSigInPuzzle = 1
                    ElseIf _Info_Was_Sig = 2 Then
                        frm_Info.E1_0.BackColor = Color.Silver
                        frm_Info.E2_0.BackColor = Color.Silver
                        frm_Info.E3_0.BackColor = Color.Red
                        frm_Info.E4_0.BackColor = Color.Silver
                        _PosSigInPuzzle = 2
                    ElseIf _Info_Was_Sig = 3 Then
                        frm_Info.E1_0.BackColor = Color.Silver
                        frm_Info.E2_0.BackColor = Color.Silver
                        frm_Info.E3_0.BackColor = Color.Silver
                        frm_Info.E4_0.BackColor = Color.Red
                        _PosSigInPuzzle = 3
                    End If
                End If
            ' The fourth tab sets _LetzterReiter, _Info_Was and _PosSigInPuzzle all to 4, and
            ' colours E1_0 red.
            Case 3
                _LayerZuordnung = 4
                Layer = 4
                IMG = Nothing
                frm_Info.E1_0.BackColor = Color.Red
                frm_Info.E2_0.BackColor = Color.Silver
                frm_Info.E3_0.BackColor = Color.Silver
                frm_Info.E4_0.BackColor = Color.Silver
                For Each x In TabPage4.Controls
                    Select Case x.backcolor
                        Case Color.Red
                            IMG = x.backgroundimage
                    End Select
                Next
                _LetzterReiter = 4
                _Info_Was = 4
                _PosSigInPuzzle = 4
        End Select
    End Sub
    ''' <summary>
    ''' A click on the empty area of the page clears its selection. Every control turns silver,
    ''' which is not red, so TabControl1_Click finds nothing to restore afterwards. IMG is cleared
    ''' inside the loop, so a page with no controls leaves IMG as it was.
    ''' </summary>
    Private Sub TabPage2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Click
        For Each x In TabPage2.Controls
            x.backcolor = Color.Silver
            IMG = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Same clearing as for TabPage2, applied to TabPage1's tiles.
    ''' </summary>
    Private Sub TabPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Click
        For Each x In TabPage1.Controls
            x.backcolor = Color.Silver
            IMG = Nothing
        Next

    End Sub
    ''' <summary>
    ''' Same clearing, applied to TabPage3's tiles.
    ''' </summary>
    Private Sub TabPage3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage3.Click
        For Each x In TabPage3.Controls
            x.backcolor = Color.Silver
            IMG = Nothing
        Next

    End Sub
    ''' <summary>
    ''' Same clearing, applied to TabPage4's tiles.
    ''' </summary>
    Private Sub TabPage4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage4.Click
        For Each x In TabPage4.Controls
            x.backcolor = Color.Silver
            IMG = Nothing
        Next
    End Sub
  
End Class
