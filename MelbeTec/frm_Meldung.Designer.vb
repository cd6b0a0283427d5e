<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Meldung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_Meldung = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lbl_Meldung
        '
        Me.lbl_Meldung.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbl_Meldung.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbl_Meldung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Meldung.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Meldung.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Meldung.Multiline = True
        Me.lbl_Meldung.Name = "lbl_Meldung"
        Me.lbl_Meldung.ReadOnly = True
        Me.lbl_Meldung.Size = New System.Drawing.Size(702, 72)
        Me.lbl_Meldung.TabIndex = 1
        Me.lbl_Meldung.TabStop = False
        Me.lbl_Meldung.Text = "Leere Eingabe"
        Me.lbl_Meldung.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frm_Meldung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(702, 72)
        Me.Controls.Add(Me.lbl_Meldung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frm_Meldung"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frm_Meldung"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbl_Meldung As System.Windows.Forms.TextBox
End Class
