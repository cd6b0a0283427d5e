Imports System.Drawing.Drawing2D

''' <summary>
''' Assignment dialog opened by Zuordnen and prepared by Form1.EingabeInitialisieren: the EEP
''' tracks of connections A to D and the switch (Was 1), a signal (Was 2 to 4) or a camera or
''' signal ID (Was 5). The track plan of the panel's track system is drawn beside the lists.
''' </summary>
Public Class frm_Gleisvergabe

    Public Was As Integer = 1
    Private Massstab As Single = 4

    Private Sub frm_Gleisvergabe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = ListeTexte(61)
        lbl_A.Text = ListeTexte(62)
        lbl_B.Text = ListeTexte(63)
        lbl_C.Text = ListeTexte(64)
        lbl_D.Text = ListeTexte(65)
        chk_Verdreht.Text = ListeTexte(67)
        btn_Weiche.Text = ListeTexte(70)
        btn_OK.Text = ListeTexte(60)
        btn_Abbrechen.Text = ListeTexte(59)
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If Was = 1 Then
            ListeTracks(0) = Val(cbo_A.Text)
            ListeTracks(1) = Val(cbo_B.Text)
            ListeTracks(2) = Val(cbo_C.Text)
            ListeTracks(3) = Val(cbo_D.Text)
        End If
        SignalWeichenID = Val(cbo_Auswahl.Text)
        KamName = cbo_Auswahl.Text
        Verdreht = chk_Verdreht.Checked
        Abgebrochen = False
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Shows the chosen switch with its branches in frm_Tauschen.
    ''' </summary>
    Private Sub btn_Weiche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Weiche.Click
        Temp_SGID = Val(cbo_Auswahl.Text)
        frm_Tauschen.ShowDialog()
    End Sub

    Private Sub IC_vergroessern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_vergroessern.Click
        If Massstab < 32 Then Massstab *= 2
        pnl_Plan.Invalidate()
    End Sub

    Private Sub IC_verkleinern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IC_verkleinern.Click
        If Massstab > 1 Then Massstab /= 2
        pnl_Plan.Invalidate()
    End Sub

    Private Sub Auswahl_Geaendert(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_A.TextChanged, cbo_B.TextChanged, cbo_C.TextChanged, cbo_D.TextChanged
        pnl_Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the tracks of the panel's track system from their computed geometry, like
    ''' frm_Tauschen draws a switch; the tracks chosen for A to D in red, each with its ID.
    ''' </summary>
    Private Sub pnl_Plan_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_Plan.Paint
        Dim Gleise = (From gl In Liste_Gleise Where gl.GleisSystemID = LayerWas).ToList
        If Gleise.Count = 0 Then Exit Sub
        Dim Gewaehlt() As Double = {Val(cbo_A.Text), Val(cbo_B.Text), Val(cbo_C.Text), Val(cbo_D.Text)}
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TranslateTransform(20, 20)
        g.ScaleTransform(Massstab, Massstab)
        g.TranslateTransform(-Gleise.Min(Function(gl) Math.Min(gl.SX, gl.ZX)), -Gleise.Min(Function(gl) Math.Min(gl.SY, gl.ZY)))
        Dim Schrift As New Font(Font.FontFamily, 9 / Massstab)
        For Each gl In Gleise
            Dim Stift As New Pen(If(Gewaehlt.Contains(gl.GleisID), Color.Red, Color.Black), 2 / Massstab)
            If gl.Gerade Then
                g.DrawLine(Stift, gl.SX, gl.SY, gl.ZX, gl.ZY)
            Else
                g.DrawArc(Stift, New RectangleF(gl.RE_L, gl.RE_T, gl.RE_W, gl.RE_H), gl.Startwinkel, gl.Endwinkel)
            End If
            g.DrawString(CStr(gl.GleisID), Schrift, Brushes.Blue, (gl.SX + gl.ZX) / 2, (gl.SY + gl.ZY) / 2)
            Stift.Dispose()
        Next
        Schrift.Dispose()
    End Sub

    ''' <summary>
    ''' Shows frm_Meldung with _Text for _Zeit milliseconds; with _Warten the call returns only
    ''' when the message has closed.
    ''' </summary>
    Public Sub MeldungAufrufen(ByVal _Text As String, ByVal _Zeit As Integer, ByVal _Warten As Boolean)
        Dim Meldung As frm_Meldung = frm_Meldung
        Meldung.lbl_Meldung.Text = _Text
        Meldung.Timer1.Interval = _Zeit
        Meldung.Show()
        Do While _Warten And Meldung.Visible
            Application.DoEvents()
        Loop
    End Sub

End Class
