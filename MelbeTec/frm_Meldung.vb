''' <summary>
''' Shows a short notice placed bottom-centre relative to Form1's size, then closes itself on the
''' first timer tick.
''' </summary>
Public Class frm_Meldung
    Private Sub frm_Meldung_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = (My.Forms.Form1.Height - (Me.Height + 70))
        Me.Left = CInt((My.Forms.Form1.Width / 2) - (Me.Width / 2))
        ' The caller (frm_Gleisvergabe.MeldungAufrufen) sets Interval before Show.
        Timer1.Start()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopping first keeps the timer from ticking again while the form closes.
        Timer1.Stop()
        Me.Close()
    End Sub

    Private Sub lbl_Meldung_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Meldung.TextChanged

    End Sub
End Class
