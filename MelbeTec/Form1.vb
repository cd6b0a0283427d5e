' Declares part of a Windows Forms window. Helper objects from the imported MyFunc, Tracks and
' Builder namespaces and an empty bitmap list are created along with the form. The constructor
' builds the controls through InitializeComponent. The WithEvents toolbar buttons, text boxes and
' menu items are the controls that event handlers attach to.
Imports MyFunc
Imports Tracks
Imports Builder

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private MF As New MyFunc.EepInstallLocator
    Private MT As New Tracks.Tracks
    Private BU As New Builder.Funktionen
    Private LST_Bilder As New List(Of Bitmap)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' Contained components are released only on explicit disposal, not during
            ' finalization, and only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind handlers to these controls; assigning a new control to
    ''' a field moves its handlers to that control.
    ''' </summary>
    Friend WithEvents IC_mR_hinzu As System.Windows.Forms.ToolStripButton
    Friend WithEvents IC_mS_Loeschen As System.Windows.Forms.ToolStripButton
    Friend WithEvents IC_mR_Loeschen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_Status As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents IC_Loeschen As System.Windows.Forms.ToolStripButton
    Friend WithEvents IC_Kopieren As System.Windows.Forms.ToolStripButton
    Friend WithEvents IC_Ausschneiden As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ic_Einfuegen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ctx_Zuweisung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_Gesamt As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Zuordnung_loeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Workshop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Hilfe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_Layer As System.Windows.Forms.ToolStripTextBox

End Class
