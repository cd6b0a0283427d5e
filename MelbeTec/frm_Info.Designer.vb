<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Info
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
        Me.E1_0 = New System.Windows.Forms.Panel()
        Me.E2_0 = New System.Windows.Forms.Panel()
        Me.E3_0 = New System.Windows.Forms.Panel()
        Me.E4_0 = New System.Windows.Forms.Panel()
        Me.E5_0 = New System.Windows.Forms.Panel()
        Me.lbl_E1 = New System.Windows.Forms.Label()
        Me.lbl_E2 = New System.Windows.Forms.Label()
        Me.lbl_E3 = New System.Windows.Forms.Label()
        Me.lbl_E4 = New System.Windows.Forms.Label()
        Me.lbl_Kamera_Name = New System.Windows.Forms.Label()
        Me.btn_Ohne = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'E1_0
        '
        Me.E1_0.BackColor = System.Drawing.Color.Silver
        Me.E1_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.E1_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.E1_0.Location = New System.Drawing.Point(8, 8)
        Me.E1_0.Name = "E1_0"
        Me.E1_0.Size = New System.Drawing.Size(64, 64)
        Me.E1_0.Tag = "1"
        '
        'E2_0
        '
        Me.E2_0.BackColor = System.Drawing.Color.Silver
        Me.E2_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.E2_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.E2_0.Location = New System.Drawing.Point(80, 8)
        Me.E2_0.Name = "E2_0"
        Me.E2_0.Size = New System.Drawing.Size(64, 64)
        Me.E2_0.Tag = "2"
        '
        'E3_0
        '
        Me.E3_0.BackColor = System.Drawing.Color.Silver
        Me.E3_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.E3_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.E3_0.Location = New System.Drawing.Point(152, 8)
        Me.E3_0.Name = "E3_0"
        Me.E3_0.Size = New System.Drawing.Size(64, 64)
        Me.E3_0.Tag = "3"
        '
        'E4_0
        '
        Me.E4_0.BackColor = System.Drawing.Color.Silver
        Me.E4_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.E4_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.E4_0.Location = New System.Drawing.Point(224, 8)
        Me.E4_0.Name = "E4_0"
        Me.E4_0.Size = New System.Drawing.Size(64, 64)
        Me.E4_0.Tag = "4"
        '
        'E5_0
        '
        Me.E5_0.BackColor = System.Drawing.Color.Silver
        Me.E5_0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.E5_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.E5_0.Location = New System.Drawing.Point(296, 8)
        Me.E5_0.Name = "E5_0"
        Me.E5_0.Size = New System.Drawing.Size(64, 64)
        Me.E5_0.Tag = "5"
        '
        'lbl_E1
        '
        Me.lbl_E1.Location = New System.Drawing.Point(6, 76)
        Me.lbl_E1.Name = "lbl_E1"
        Me.lbl_E1.Size = New System.Drawing.Size(68, 30)
        Me.lbl_E1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_E2
        '
        Me.lbl_E2.Location = New System.Drawing.Point(78, 76)
        Me.lbl_E2.Name = "lbl_E2"
        Me.lbl_E2.Size = New System.Drawing.Size(68, 30)
        Me.lbl_E2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_E3
        '
        Me.lbl_E3.Location = New System.Drawing.Point(150, 76)
        Me.lbl_E3.Name = "lbl_E3"
        Me.lbl_E3.Size = New System.Drawing.Size(68, 30)
        Me.lbl_E3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_E4
        '
        Me.lbl_E4.Location = New System.Drawing.Point(222, 76)
        Me.lbl_E4.Name = "lbl_E4"
        Me.lbl_E4.Size = New System.Drawing.Size(68, 30)
        Me.lbl_E4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_Kamera_Name
        '
        Me.lbl_Kamera_Name.Location = New System.Drawing.Point(294, 76)
        Me.lbl_Kamera_Name.Name = "lbl_Kamera_Name"
        Me.lbl_Kamera_Name.Size = New System.Drawing.Size(68, 30)
        Me.lbl_Kamera_Name.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btn_Ohne
        '
        Me.btn_Ohne.Location = New System.Drawing.Point(8, 110)
        Me.btn_Ohne.Name = "btn_Ohne"
        Me.btn_Ohne.Size = New System.Drawing.Size(352, 26)
        Me.btn_Ohne.UseVisualStyleBackColor = True
        '
        'frm_Info
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 144)
        Me.Controls.Add(Me.E1_0)
        Me.Controls.Add(Me.E2_0)
        Me.Controls.Add(Me.E3_0)
        Me.Controls.Add(Me.E4_0)
        Me.Controls.Add(Me.E5_0)
        Me.Controls.Add(Me.lbl_E1)
        Me.Controls.Add(Me.lbl_E2)
        Me.Controls.Add(Me.lbl_E3)
        Me.Controls.Add(Me.lbl_E4)
        Me.Controls.Add(Me.lbl_Kamera_Name)
        Me.Controls.Add(Me.btn_Ohne)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frm_Info"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents E1_0 As System.Windows.Forms.Panel
    Friend WithEvents E2_0 As System.Windows.Forms.Panel
    Friend WithEvents E3_0 As System.Windows.Forms.Panel
    Friend WithEvents E4_0 As System.Windows.Forms.Panel
    Friend WithEvents E5_0 As System.Windows.Forms.Panel
    Friend WithEvents lbl_E1 As System.Windows.Forms.Label
    Friend WithEvents lbl_E2 As System.Windows.Forms.Label
    Friend WithEvents lbl_E3 As System.Windows.Forms.Label
    Friend WithEvents lbl_E4 As System.Windows.Forms.Label
    Friend WithEvents lbl_Kamera_Name As System.Windows.Forms.Label
    Friend WithEvents btn_Ohne As System.Windows.Forms.Button
End Class
