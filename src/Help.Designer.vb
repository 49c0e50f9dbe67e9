<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Help
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtInstructions = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtInstructions
        '
        Me.txtInstructions.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstructions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInstructions.Multiline = True
        Me.txtInstructions.Name = "txtInstructions"
        Me.txtInstructions.ReadOnly = True
        Me.txtInstructions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInstructions.TabStop = False
        Me.txtInstructions.Text = _
            "1. Source File: click ""..."" to pick a text file (CSV, TXT), or type its path and press Enter. " + _
            "BatchIt! counts its lines and shows the first one." + vbCrLf + vbCrLf + _
            "2. Tick ""First line is a header"" when the first line holds column names. With ""Replicate header " + _
            "in every batch file"" that line starts every batch file; without it, no batch file holds it. " + _
            "Clearing the header box clears and locks replicate." + vbCrLf + vbCrLf + _
            "3. Enter Lines per Batch File or Number of Batch Files and press Enter: the other one follows." + vbCrLf + vbCrLf + _
            "4. Batch File is the base name of the output. It starts as the source path; click ""..."" or type " + _
            "another. Go writes <name>-NN.<ext> beside it, NN numbered from 1 and zero-padded to the digits of " + _
            "the number of batch files, e.g. in-01.csv to in-12.csv." + vbCrLf + vbCrLf + _
            "5. Click Go. When batch files of that name exist already, BatchIt! asks before it deletes them." + vbCrLf + vbCrLf + _
            "6. The unregistered version processes 5,000 lines at most. Click Register for a free License Code."
        '
        'Help
        '
        Me.ClientSize = New System.Drawing.Size(480, 320)
        Me.Controls.Add(Me.txtInstructions)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Help"
        Me.ShowInTaskbar = False
        Me.Text = "BatchIt! Help"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtInstructions As System.Windows.Forms.TextBox

End Class
