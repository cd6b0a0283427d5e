<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Gleisvergabe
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.IC_vergroessern = New System.Windows.Forms.ToolStripButton()
        Me.IC_verkleinern = New System.Windows.Forms.ToolStripButton()
        Me.pnl_Plan = New System.Windows.Forms.Panel()
        Me.lbl_A = New System.Windows.Forms.Label()
        Me.cbo_A = New System.Windows.Forms.ComboBox()
        Me.lbl_B = New System.Windows.Forms.Label()
        Me.cbo_B = New System.Windows.Forms.ComboBox()
        Me.lbl_C = New System.Windows.Forms.Label()
        Me.cbo_C = New System.Windows.Forms.ComboBox()
        Me.lbl_D = New System.Windows.Forms.Label()
        Me.cbo_D = New System.Windows.Forms.ComboBox()
        Me.lbl_Auswahl = New System.Windows.Forms.Label()
        Me.cbo_Auswahl = New System.Windows.Forms.ComboBox()
        Me.chk_Verdreht = New System.Windows.Forms.CheckBox()
        Me.btn_Weiche = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Abbrechen = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IC_vergroessern, Me.IC_verkleinern})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(820, 39)
        '
        'IC_vergroessern
        '
        Me.IC_vergroessern.Name = "IC_vergroessern"
        Me.IC_vergroessern.Size = New System.Drawing.Size(32, 32)
        '
        'IC_verkleinern
        '
        Me.IC_verkleinern.Name = "IC_verkleinern"
        Me.IC_verkleinern.Size = New System.Drawing.Size(32, 32)
        '
        'pnl_Plan
        '
        Me.pnl_Plan.BackColor = System.Drawing.Color.White
        Me.pnl_Plan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Plan.Location = New System.Drawing.Point(8, 44)
        Me.pnl_Plan.Name = "pnl_Plan"
        Me.pnl_Plan.Size = New System.Drawing.Size(560, 420)
        '
        'lbl_A
        '
        Me.lbl_A.Location = New System.Drawing.Point(580, 51)
        Me.lbl_A.Name = "lbl_A"
        Me.lbl_A.Size = New System.Drawing.Size(90, 20)
        '
        'cbo_A
        '
        Me.cbo_A.Location = New System.Drawing.Point(672, 48)
        Me.cbo_A.Name = "cbo_A"
        Me.cbo_A.Size = New System.Drawing.Size(140, 21)
        '
        'lbl_B
        '
        Me.lbl_B.Location = New System.Drawing.Point(580, 81)
        Me.lbl_B.Name = "lbl_B"
        Me.lbl_B.Size = New System.Drawing.Size(90, 20)
        '
        'cbo_B
        '
        Me.cbo_B.Location = New System.Drawing.Point(672, 78)
        Me.cbo_B.Name = "cbo_B"
        Me.cbo_B.Size = New System.Drawing.Size(140, 21)
        '
        'lbl_C
        '
        Me.lbl_C.Location = New System.Drawing.Point(580, 111)
        Me.lbl_C.Name = "lbl_C"
        Me.lbl_C.Size = New System.Drawing.Size(90, 20)
        '
        'cbo_C
        '
        Me.cbo_C.Location = New System.Drawing.Point(672, 108)
        Me.cbo_C.Name = "cbo_C"
        Me.cbo_C.Size = New System.Drawing.Size(140, 21)
        '
        'lbl_D
        '
        Me.lbl_D.Location = New System.Drawing.Point(580, 141)
        Me.lbl_D.Name = "lbl_D"
        Me.lbl_D.Size = New System.Drawing.Size(90, 20)
        '
        'cbo_D
        '
        Me.cbo_D.Location = New System.Drawing.Point(672, 138)
        Me.cbo_D.Name = "cbo_D"
        Me.cbo_D.Size = New System.Drawing.Size(140, 21)
        '
        'lbl_Auswahl
        '
        Me.lbl_Auswahl.Location = New System.Drawing.Point(580, 181)
        Me.lbl_Auswahl.Name = "lbl_Auswahl"
        Me.lbl_Auswahl.Size = New System.Drawing.Size(90, 20)
        '
        'cbo_Auswahl
        '
        Me.cbo_Auswahl.Location = New System.Drawing.Point(672, 178)
        Me.cbo_Auswahl.Name = "cbo_Auswahl"
        Me.cbo_Auswahl.Size = New System.Drawing.Size(140, 21)
        '
        'chk_Verdreht
        '
        Me.chk_Verdreht.Location = New System.Drawing.Point(672, 208)
        Me.chk_Verdreht.Name = "chk_Verdreht"
        Me.chk_Verdreht.Size = New System.Drawing.Size(140, 24)
        '
        'btn_Weiche
        '
        Me.btn_Weiche.Location = New System.Drawing.Point(672, 238)
        Me.btn_Weiche.Name = "btn_Weiche"
        Me.btn_Weiche.Size = New System.Drawing.Size(140, 26)
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(580, 436)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(110, 28)
        '
        'btn_Abbrechen
        '
        Me.btn_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Abbrechen.Location = New System.Drawing.Point(702, 436)
        Me.btn_Abbrechen.Name = "btn_Abbrechen"
        Me.btn_Abbrechen.Size = New System.Drawing.Size(110, 28)
        '
        'frm_Gleisvergabe
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Abbrechen
        Me.ClientSize = New System.Drawing.Size(820, 472)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.pnl_Plan)
        Me.Controls.Add(Me.lbl_A)
        Me.Controls.Add(Me.cbo_A)
        Me.Controls.Add(Me.lbl_B)
        Me.Controls.Add(Me.cbo_B)
        Me.Controls.Add(Me.lbl_C)
        Me.Controls.Add(Me.cbo_C)
        Me.Controls.Add(Me.lbl_D)
        Me.Controls.Add(Me.cbo_D)
        Me.Controls.Add(Me.lbl_Auswahl)
        Me.Controls.Add(Me.cbo_Auswahl)
        Me.Controls.Add(Me.chk_Verdreht)
        Me.Controls.Add(Me.btn_Weiche)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Gleisvergabe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents IC_vergroessern As System.Windows.Forms.ToolStripButton
    Friend WithEvents IC_verkleinern As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnl_Plan As System.Windows.Forms.Panel
    Friend WithEvents lbl_A As System.Windows.Forms.Label
    Friend WithEvents cbo_A As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_B As System.Windows.Forms.Label
    Friend WithEvents cbo_B As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_C As System.Windows.Forms.Label
    Friend WithEvents cbo_C As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_D As System.Windows.Forms.Label
    Friend WithEvents cbo_D As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Auswahl As System.Windows.Forms.Label
    Friend WithEvents cbo_Auswahl As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Verdreht As System.Windows.Forms.CheckBox
    Friend WithEvents btn_Weiche As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Abbrechen As System.Windows.Forms.Button
End Class
