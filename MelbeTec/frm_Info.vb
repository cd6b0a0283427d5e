''' <summary>
''' Info window beside Form1: E1_0 to E5_0 show the layers of the current tile (track, three
''' signals, camera), the labels below them the assigned IDs. A click on a field with an image
''' opens its assignment.
''' </summary>
Public Class frm_Info

    Private Sub frm_Info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = ListeTexte(73)
        btn_Ohne.Text = ListeTexte(74)
        Me.Left = Form1.Left + Form1.Width - Me.Width - 20
        Me.Top = 100
    End Sub

    ''' <summary>
    ''' Plain editing mode: neither complete assignment nor the other mode is active.
    ''' </summary>
    Public Sub btn_Ohne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ohne.Click
        _KomplettZuordnen = False
        _Sonstiges = False
        Form1.PuzzleAktualisieren(False, False, False)
    End Sub

    ''' <summary>
    ''' A field with an image opens its assignment; the camera field always as layer 4. On the
    ''' signal tab an empty signal field becomes the slot the next signal icon goes into.
    ''' </summary>
    Private Sub E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E1_0.Click, E2_0.Click, E3_0.Click, E4_0.Click, E5_0.Click
        Dim Nr As Integer = CInt(sender.Tag)
        If sender.BackgroundImage Is Nothing Then
            If Layer = 3 And Nr >= 2 And Nr <= 4 Then
                _Info_Was_Sig = Nr - 1
                frm_Elemente.TabControl1_Click(Nothing, Nothing)
            End If
        Else
            Zuordnen(If(Nr = 5, 4, Layer), Nr)
        End If
    End Sub

    ''' <summary>
    ''' Clears assignment _Nr (1 tracks and switch, 2 to 4 signals) of the current tile and
    ''' recolours the tile if the field of that assignment shows an icon: the ID_2 of an
    ''' end-of-track tile belongs to field 5.
    ''' </summary>
    Public Sub Zuordnung_Loeschen(ByVal _Nr As Integer)
        For Each _x As Object In Form1.Panel2.Controls
            If _x.Tag.Position_X = AktuellePositionX And _x.Tag.Position_Y = AktuellePositionY Then
                If _Nr = 1 Then
                    _x.Tag.TRACK_A = 0
                    _x.Tag.TRACK_B = 0
                    _x.Tag.TRACK_C = 0
                    _x.Tag.TRACK_D = 0
                    _x.Tag.Switch = 0
                    _x.Tag.SwitchSet_A = ""
                    _x.Tag.SwitchSet_B = ""
                    _x.Tag.SwitchSet_C = ""
                    _x.Tag.SwitchSet_D = ""
                Else
                    CallByName(_x.Tag, "ID_" & _Nr, CallType.Set, 0)
                End If
                Dim Feld As Integer = If(_Nr = 2 And _x.Tag.ICON_5 >= 1000, 5, _Nr)
                If Controls("E" & Feld & "_0").BackgroundImage IsNot Nothing Then
                    _x.Tag.FarbeHintergrund = If(Form1.Komplett_Zugeordnet(_x.Tag, Feld = 1, Feld - 1), Color.Silver, Color.LightPink)
                End If
                PuzzleVeraendert = True
                Exit For
            End If
        Next
        Form1.PuzzleAktualisieren(False, False, False)
    End Sub

End Class
