' Handles closing and Shift-key tracking for the main form, and cuts bitmap tiles with a
' transparent key colour out of a larger image.
Imports MyFunc
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function CopyBitmap(ByVal source As Bitmap, ByVal part As Rectangle) As Bitmap
        ' The result has the size of part, so part (10,20,32,32) gives a 32x32 bitmap holding
        ' source pixels x 10–41 and y 20–51.
        Dim result As New Bitmap(part.Width, part.Height)
        Dim g As Graphics = Graphics.FromImage(result)
        g.DrawImage(source, 0, 0, part, GraphicsUnit.Pixel)
        g.Dispose()
        ' Only pixels that exactly match this key colour become transparent; near matches stay
        ' opaque.
        result.MakeTransparent(Color.FromArgb(255, &HFF, 0, &H80))
        Return result
    End Function
#Region "Events bearbeiten"
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


        ' Only the first process named VideoWizzard is killed. Any further instances keep running.
        ' A process that ended after GetProcesses has no name under Mono and is skipped.
        For Each _pr As Process In Process.GetProcesses
            Try
                If _pr.ProcessName = "VideoWizzard" Then
                    _pr.Kill()
                    Exit For
                End If
            Catch ex As InvalidOperationException
            End Try
        Next


        ' The save prompt appears only for unsaved changes, and this handler never sets e.Cancel,
        ' so the form still closes after either answer.
        If PuzzleVeraendert = True Then
            frm_Elemente.Hide()
            frm_Info.Hide()
            If MsgBox(ListeTexte(8), MsgBoxStyle.YesNo, ListeTexte(4)) = MsgBoxResult.Yes Then mnu_Speichern_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' _ShiftGedrueckt stays True until the matching KeyUp reaches this form.
        If e.KeyCode = Keys.ShiftKey Then _ShiftGedrueckt = True
    End Sub

    Private Sub Form1_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            If _ShiftGedrueckt Then _ShiftGedrueckt = False
        End If

    End Sub

#End Region







End Class
