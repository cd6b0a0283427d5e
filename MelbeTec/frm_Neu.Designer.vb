<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Neu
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
        Me.btn_Abbrechen = New System.Windows.Forms.Button()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.grp_Neu = New System.Windows.Forms.GroupBox()
        Me.txt_Reihen = New System.Windows.Forms.TextBox()
        Me.txt_Spalten = New System.Windows.Forms.TextBox()
        Me.LAZ = New System.Windows.Forms.Label()
        Me.LAS = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.grp_Neu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Abbrechen
        '
        Me.btn_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Abbrechen.Location = New System.Drawing.Point(12, 267)
        Me.btn_Abbrechen.Name = "btn_Abbrechen"
        Me.btn_Abbrechen.Size = New System.Drawing.Size(96, 31)
        Me.btn_Abbrechen.TabIndex = 3
        Me.btn_Abbrechen.Text = "Abbrechen"
        Me.btn_Abbrechen.UseVisualStyleBackColor = True
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(126, 266)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(153, 32)
        Me.btn_ok.TabIndex = 2
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'grp_Neu
        '
        Me.grp_Neu.Controls.Add(Me.txt_Reihen)
        Me.grp_Neu.Controls.Add(Me.txt_Spalten)
        Me.grp_Neu.Controls.Add(Me.LAZ)
        Me.grp_Neu.Controls.Add(Me.LAS)
        Me.grp_Neu.Location = New System.Drawing.Point(12, 144)
        Me.grp_Neu.Name = "grp_Neu"
        Me.grp_Neu.Size = New System.Drawing.Size(267, 117)
        Me.grp_Neu.TabIndex = 2
        Me.grp_Neu.TabStop = False
        Me.grp_Neu.Tag = "5"
        Me.grp_Neu.Text = "Festlegen der neuen Größe:"
        '
        'txt_Reihen
        '
        Me.txt_Reihen.Location = New System.Drawing.Point(128, 67)
        Me.txt_Reihen.Name = "txt_Reihen"
        Me.txt_Reihen.Size = New System.Drawing.Size(115, 20)
        Me.txt_Reihen.TabIndex = 1
        Me.txt_Reihen.Text = "5"
        Me.txt_Reihen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txt_Reihen, "Test")
        '
        'txt_Spalten
        '
        Me.txt_Spalten.Location = New System.Drawing.Point(128, 35)
        Me.txt_Spalten.Name = "txt_Spalten"
        Me.txt_Spalten.Size = New System.Drawing.Size(115, 20)
        Me.txt_Spalten.TabIndex = 0
        Me.txt_Spalten.Text = "10"
        Me.txt_Spalten.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txt_Spalten, "Test")
        '
        'LAZ
        '
        Me.LAZ.AutoSize = True
        Me.LAZ.Location = New System.Drawing.Point(23, 70)
        Me.LAZ.Name = "LAZ"
        Me.LAZ.Size = New System.Drawing.Size(92, 13)
        Me.LAZ.TabIndex = 1
        Me.LAZ.Text = "Anzahl der Zeilen:"
        '
        'LAS
        '
        Me.LAS.AutoSize = True
        Me.LAS.Location = New System.Drawing.Point(23, 38)
        Me.LAS.Name = "LAS"
        Me.LAS.Size = New System.Drawing.Size(99, 13)
        Me.LAS.TabIndex = 0
        Me.LAS.Text = "Anzahl der Spalten:"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 126)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Legen Sie hier fest, was Sie erstellen möchten"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(24, 98)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(103, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "Sonstige Splines"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(24, 75)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(86, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "Straßenbahn"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(24, 52)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(66, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Strassen"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(24, 29)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(54, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Gleise"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'frm_Neu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Abbrechen
        Me.ClientSize = New System.Drawing.Size(293, 317)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grp_Neu)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.btn_Abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frm_Neu"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Neues Puzzle anlegen"
        Me.TopMost = True
        Me.grp_Neu.ResumeLayout(False)
        Me.grp_Neu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents grp_Neu As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Reihen As System.Windows.Forms.TextBox
    Friend WithEvents txt_Spalten As System.Windows.Forms.TextBox
    Friend WithEvents LAZ As System.Windows.Forms.Label
    Friend WithEvents LAS As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
End Class
