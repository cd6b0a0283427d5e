Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Speichern"

    ''' <summary>
    ''' Saves the panel under its file name; a panel without one is saved as a new file.
    ''' </summary>
    Private Sub mnu_Speichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Speichern.Click, IC_Speichern.Click
        If AnlagenNameInklPfad = "" Then
            mnu_SpeichernUnter_Click(Nothing, Nothing)
        Else
            PuzzleSpeichern(AnlagenNameInklPfad)
        End If
    End Sub

    Private Sub mnu_SpeichernUnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SpeichernUnter.Click, IC_SpeichernUnter.Click
        With SaveFileDialog1
            .Title = ListeTexte(10)
            .InitialDirectory = EEPGBSPfad
            .Filter = ListeTexte(7)
            .FileName = ""
        End With
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            AnlagenNameInklPfad = SaveFileDialog1.FileName
            PuzzleSpeichern(AnlagenNameInklPfad)
        End If
    End Sub

    ''' <summary>
    ''' Writes the panel as the INI file IC_Oeffnen_Click reads: [TELLAVEL] with Size and Layer,
    ''' and one section "column,row" for every tile that carries an icon. The gap tile keeps 36
    ''' as first icon; end-of-track tiles (1000 to 1003) are written as 37, 38, 39 and 44.
    ''' </summary>
    Public Sub PuzzleSpeichern(ByVal _Datei As String)
        If IO.File.Exists(_Datei) Then IO.File.Delete(_Datei)
        WritePrivateProfileString("TELLAVEL", "Size", AnzahlSpalten & "," & AnzahlZeilen, _Datei)
        WritePrivateProfileString("TELLAVEL", "Layer", CStr(LayerWas), _Datei)

        For Each Kachel In Panel2.Controls
            Dim T = Kachel.Tag
            If T.ICON_1 = 0 And T.ICON_2 = 0 And T.ICON_3 = 0 And T.ICON_4 = 0 And T.ICON_5 = 0 Then Continue For
            Dim Abschnitt As String = T.Position_X & "," & T.Position_Y
            Dim Icons As String = T.ICON_1 & "," & T.ICON_2 & "," & T.ICON_3 & "," & T.ICON_4
            If T.ICON_5 = 36 Then Icons = "36," & T.ICON_2 & "," & T.ICON_3 & "," & T.ICON_4
            If T.ICON_5 >= 1000 And T.ICON_5 <= 1003 Then Icons = "0," & {37, 38, 39, 44}(T.ICON_5 - 1000) & ",0,0"
            WritePrivateProfileString(Abschnitt, "Icons", Icons, _Datei)
            WritePrivateProfileString(Abschnitt, "TracksA", CStr(T.TRACK_A), _Datei)
            WritePrivateProfileString(Abschnitt, "TracksB", CStr(T.TRACK_B), _Datei)
            WritePrivateProfileString(Abschnitt, "TracksC", CStr(T.TRACK_C), _Datei)
            WritePrivateProfileString(Abschnitt, "TracksD", CStr(T.TRACK_D), _Datei)
            WritePrivateProfileString(Abschnitt, "Signals", T.ID_2 & "," & T.ID_3 & "," & T.ID_4, _Datei)
            WritePrivateProfileString(Abschnitt, "Switch", CStr(T.Switch), _Datei)
            WritePrivateProfileString(Abschnitt, "SwitchSet", T.SwitchSet_A & "," & T.SwitchSet_B & "," & T.SwitchSet_C & "," & T.SwitchSet_D, _Datei)
            WritePrivateProfileString(Abschnitt, "Camera", T.KameraName & "", _Datei)
        Next

        Me.Text = ProgrammUeberschrift & " - " & IO.Path.GetFileName(_Datei)
        PuzzleVeraendert = False
    End Sub

#End Region

    Private Sub mnu_Oeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Oeffnen.Click
        IC_Oeffnen_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Preview of the switch the current tile controls, drawn by frm_Tauschen.
    ''' </summary>
    Private Sub IC_Vorschau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_Vorschau.Click
        For Each Kachel In Panel2.Controls
            If Kachel.Tag.Position_X = AktuellePositionX And Kachel.Tag.Position_Y = AktuellePositionY Then Temp_SGID = Kachel.Tag.Switch
        Next
        frm_Tauschen.ShowDialog()
    End Sub

End Class
