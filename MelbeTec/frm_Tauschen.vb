' Draws on Panel1 the track piece whose Key_ID equals Temp_SGID, then the first piece in
' Liste_Gleise whose Anfang equals that piece's Fahrt, joined end to start. The first loop moves
' its piece so its start lies at the origin and stores the moved end point in the fields SX and
' SY. The second loop must run after it, because it starts its piece at those fields. Both loops
' draw red arrows, as lines or arcs depending on Gerade.
Imports System.Drawing.Drawing2D

Public Class frm_Tauschen

    ''' <summary>
    ''' Set from the matched piece's Fahrt and used by the second loop to find the next piece; if no
    ''' piece matches Temp_SGID it keeps its earlier value, initially 0.
    ''' </summary>
    Dim Fahrt As Integer = 0
    Dim Abzweig As Integer = 0
    Dim KoAbzweig As Integer = 0
    Dim DiffX As Single = 0
    Dim DiffY As Single = 0
    Dim OffsetX As Single = 0
    Dim OffsetY As Single = 0
    Dim OffsetX1 As Single = 0
    Dim OffsetY1 As Single = 0
    ''' <summary>
    ''' End point of the first piece after shifting, e.g. start (10,20) and end (30,20) give SX, SY
    ''' = (20,0).
    ''' </summary>
    Dim SX As Single = 0
    Dim SY As Single = 0

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        For Each gl In Liste_Gleise
            If gl.Key_ID = Temp_SGID Then
                DoubleBuffered = True
                Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
                Dim g As Graphics = Panel1.CreateGraphics()
                'Koordinatensystem um 350/350 verschieben
                g.TranslateTransform(350, 350)
                g.ScaleTransform(4, 4)
                g.SmoothingMode = SmoothingMode.HighSpeed
                Dim DiffX As Single = gl.ZX - gl.SX
                Dim DiffY As Single = gl.ZY - gl.SY
                Fahrt = gl.Fahrt
                Abzweig = gl.Abzweig
                KoAbzweig = gl.KoAbzweig

                ' Adding the negated start puts the start at (0,0), which after the transforms is
                ' panel pixel 350,350.
                OffsetX = gl.SX * -1
                OffsetY = gl.SY * -1

                'gemeinsamer Referenzpunkt ist SX, SY
                Dim Pen As New Pen(Color.Red)
                Dim MyBrush As New HatchBrush(HatchStyle.OutlinedDiamond, Color.Red, Color.Red)

                Pen.StartCap = Drawing2D.LineCap.RoundAnchor
                Pen.EndCap = Drawing2D.LineCap.ArrowAnchor

                If gl.Gerade = True Then
                    g.DrawLine(Pen, gl.SX + OffsetX, gl.SY + OffsetY, gl.ZX + OffsetX, gl.ZY + OffsetY)
                Else
                    ' The arc's bounding box is shifted by the same offset with its size kept, and
                    ' Endwinkel is passed as the sweep angle.
                    Dim TempRect As RectangleF = New RectangleF(gl.RE_L + OffsetX, gl.RE_T + OffsetY, gl.RE_W, gl.RE_H)
                    g.DrawArc(Pen, TempRect, gl.Startwinkel, gl.Endwinkel)
                    Pen.Dispose()
                End If


                'hier Vars festlegen für den Folge-Schnippel

                SX = gl.ZX + OffsetX
                SY = gl.ZY + OffsetY

                g.Dispose()
                Pen.Dispose()
                MyBrush.Dispose()

                Exit For
            End If
        Next
        For Each gl In Liste_Gleise
            'wir suchen die Gleis-Strecke mit dem Anfang(Element) in der Liste

            If gl.Anfang = Fahrt Then

                DoubleBuffered = True
                Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
                Dim g As Graphics = Panel1.CreateGraphics()
                'Koordinatensystem um 350/350 verschieben
                g.TranslateTransform(350, 350)
                g.ScaleTransform(4, 4)
                g.SmoothingMode = SmoothingMode.HighSpeed
                ' The following piece is shifted by minus its own start, then drawn from SX, SY.
                OffsetX1 = gl.SX * -1
                OffsetY1 = gl.SY * -1

                Dim _pen As Pen = New Pen(Color.Red)
                Dim MyBrush As New HatchBrush(HatchStyle.OutlinedDiamond, Color.Red, Color.Red)
                _pen.StartCap = Drawing2D.LineCap.RoundAnchor
                _pen.EndCap = Drawing2D.LineCap.ArrowAnchor
                If gl.Gerade = True Then
                    ' Draws the piece's own extent from SX, SY: start (50,50), end (50,70) with
                    ' SX, SY = (20,0) gives a line from (20,0) to (20,20).
                    g.DrawLine(_pen, SX, SY, gl.ZX + OffsetX1 + SX, gl.ZY + OffsetY1 + SY)
                Else
                    ' The arc's box gets the same shift, so the arc also begins where the first
                    ' piece ended.
                    Dim TempRect As RectangleF = New RectangleF(gl.RE_L + OffsetX1 + SX, gl.RE_T + OffsetY1 + SY, gl.RE_W, gl.RE_H)
                    g.DrawArc(_pen, TempRect, gl.Startwinkel, gl.Endwinkel)
                    _pen.Dispose()
                End If

                g.Dispose()
                _pen.Dispose()
                MyBrush.Dispose()

                ' Only the first piece with a matching Anfang is drawn.
                Exit For
            End If
        Next

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()

    End Sub
End Class
