<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form))
        Me.cmdRegister = New System.Windows.Forms.Button
        Me.pbrProgressBar = New System.Windows.Forms.ProgressBar
        Me.lblBatch = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.chbReplicateHeader = New System.Windows.Forms.CheckBox
        Me.chbHeader = New System.Windows.Forms.CheckBox
        Me.lblLinesPerBatch = New System.Windows.Forms.Label
        Me.txtBatchSize = New System.Windows.Forms.TextBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdGo = New System.Windows.Forms.Button
        Me.cmdBrowseBatch = New System.Windows.Forms.Button
        Me.txtBatchFile = New System.Windows.Forms.TextBox
        Me.txtSourceFile = New System.Windows.Forms.TextBox
        Me.lblRowCount = New System.Windows.Forms.Label
        Me.lblVisitWebSite = New System.Windows.Forms.LinkLabel
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblFirstLineContent = New System.Windows.Forms.Label
        Me.lblFirstLine = New System.Windows.Forms.Label
        Me.cmdBrowseSource = New System.Windows.Forms.Button
        Me.txtBatches = New System.Windows.Forms.TextBox
        Me.lblBatches = New System.Windows.Forms.Label
        Me.pnlLine2 = New System.Windows.Forms.Panel
        Me.pnlLine1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'cmdRegister
        '
        Me.cmdRegister.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdRegister.CausesValidation = False
        Me.cmdRegister.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        resources.ApplyResources(Me.cmdRegister, "cmdRegister")
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.TabStop = False
        Me.cmdRegister.UseVisualStyleBackColor = False
        '
        'pbrProgressBar
        '
        Me.pbrProgressBar.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbrProgressBar, "pbrProgressBar")
        Me.pbrProgressBar.Name = "pbrProgressBar"
        Me.pbrProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'lblBatch
        '
        Me.lblBatch.BackColor = System.Drawing.Color.Transparent
        Me.lblBatch.CausesValidation = False
        resources.ApplyResources(Me.lblBatch, "lblBatch")
        Me.lblBatch.Name = "lblBatch"
        '
        'lblSource
        '
        Me.lblSource.BackColor = System.Drawing.Color.Transparent
        Me.lblSource.CausesValidation = False
        resources.ApplyResources(Me.lblSource, "lblSource")
        Me.lblSource.Name = "lblSource"
        '
        'chbReplicateHeader
        '
        Me.chbReplicateHeader.BackColor = System.Drawing.Color.Transparent
        Me.chbReplicateHeader.CausesValidation = False
        resources.ApplyResources(Me.chbReplicateHeader, "chbReplicateHeader")
        Me.chbReplicateHeader.Name = "chbReplicateHeader"
        Me.chbReplicateHeader.TabStop = False
        Me.chbReplicateHeader.Tag = ""
        Me.chbReplicateHeader.UseVisualStyleBackColor = False
        '
        'chbHeader
        '
        Me.chbHeader.BackColor = System.Drawing.Color.Transparent
        Me.chbHeader.CausesValidation = False
        resources.ApplyResources(Me.chbHeader, "chbHeader")
        Me.chbHeader.Name = "chbHeader"
        Me.chbHeader.TabStop = False
        Me.chbHeader.Tag = ""
        Me.chbHeader.UseVisualStyleBackColor = False
        '
        'lblLinesPerBatch
        '
        Me.lblLinesPerBatch.BackColor = System.Drawing.Color.Transparent
        Me.lblLinesPerBatch.CausesValidation = False
        resources.ApplyResources(Me.lblLinesPerBatch, "lblLinesPerBatch")
        Me.lblLinesPerBatch.Name = "lblLinesPerBatch"
        '
        'txtBatchSize
        '
        Me.txtBatchSize.BackColor = System.Drawing.Color.White
        Me.txtBatchSize.CausesValidation = False
        resources.ApplyResources(Me.txtBatchSize, "txtBatchSize")
        Me.txtBatchSize.Name = "txtBatchSize"
        Me.txtBatchSize.Tag = ""
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdExit.CausesValidation = False
        resources.ApplyResources(Me.cmdExit, "cmdExit")
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'cmdGo
        '
        Me.cmdGo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdGo.CausesValidation = False
        resources.ApplyResources(Me.cmdGo, "cmdGo")
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.UseVisualStyleBackColor = False
        '
        'cmdBrowseBatch
        '
        Me.cmdBrowseBatch.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdBrowseBatch.CausesValidation = False
        resources.ApplyResources(Me.cmdBrowseBatch, "cmdBrowseBatch")
        Me.cmdBrowseBatch.Name = "cmdBrowseBatch"
        Me.cmdBrowseBatch.TabStop = False
        Me.cmdBrowseBatch.UseVisualStyleBackColor = False
        '
        'txtBatchFile
        '
        Me.txtBatchFile.BackColor = System.Drawing.Color.White
        Me.txtBatchFile.CausesValidation = False
        resources.ApplyResources(Me.txtBatchFile, "txtBatchFile")
        Me.txtBatchFile.Name = "txtBatchFile"
        Me.txtBatchFile.Tag = ""
        '
        'txtSourceFile
        '
        Me.txtSourceFile.BackColor = System.Drawing.Color.White
        Me.txtSourceFile.CausesValidation = False
        resources.ApplyResources(Me.txtSourceFile, "txtSourceFile")
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.txtSourceFile.Tag = ""
        '
        'lblRowCount
        '
        Me.lblRowCount.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.lblRowCount, "lblRowCount")
        Me.lblRowCount.Name = "lblRowCount"
        '
        'lblVisitWebSite
        '
        Me.lblVisitWebSite.ActiveLinkColor = System.Drawing.Color.Maroon
        Me.lblVisitWebSite.BackColor = System.Drawing.Color.Transparent
        Me.lblVisitWebSite.CausesValidation = False
        Me.lblVisitWebSite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblVisitWebSite.DisabledLinkColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.lblVisitWebSite, "lblVisitWebSite")
        Me.lblVisitWebSite.ForeColor = System.Drawing.Color.Maroon
        Me.lblVisitWebSite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblVisitWebSite.LinkColor = System.Drawing.Color.Maroon
        Me.lblVisitWebSite.Name = "lblVisitWebSite"
        Me.lblVisitWebSite.TabStop = True
        Me.lblVisitWebSite.VisitedLinkColor = System.Drawing.Color.Maroon
        '
        'tip
        '
        Me.tip.AutomaticDelay = 100
        Me.tip.AutoPopDelay = 5000
        Me.tip.InitialDelay = 100
        Me.tip.ReshowDelay = 20
        '
        'lblFirstLineContent
        '
        Me.lblFirstLineContent.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.lblFirstLineContent, "lblFirstLineContent")
        Me.lblFirstLineContent.Name = "lblFirstLineContent"
        '
        'lblFirstLine
        '
        Me.lblFirstLine.BackColor = System.Drawing.Color.Transparent
        Me.lblFirstLine.CausesValidation = False
        resources.ApplyResources(Me.lblFirstLine, "lblFirstLine")
        Me.lblFirstLine.Name = "lblFirstLine"
        '
        'cmdBrowseSource
        '
        Me.cmdBrowseSource.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdBrowseSource.CausesValidation = False
        resources.ApplyResources(Me.cmdBrowseSource, "cmdBrowseSource")
        Me.cmdBrowseSource.Name = "cmdBrowseSource"
        Me.cmdBrowseSource.TabStop = False
        Me.cmdBrowseSource.UseVisualStyleBackColor = False
        '
        'txtBatches
        '
        Me.txtBatches.BackColor = System.Drawing.Color.White
        Me.txtBatches.CausesValidation = False
        resources.ApplyResources(Me.txtBatches, "txtBatches")
        Me.txtBatches.Name = "txtBatches"
        Me.txtBatches.TabStop = False
        Me.txtBatches.Tag = ""
        '
        'lblBatches
        '
        Me.lblBatches.BackColor = System.Drawing.Color.Transparent
        Me.lblBatches.CausesValidation = False
        resources.ApplyResources(Me.lblBatches, "lblBatches")
        Me.lblBatches.Name = "lblBatches"
        '
        'pnlLine2
        '
        Me.pnlLine2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.pnlLine2, "pnlLine2")
        Me.pnlLine2.Name = "pnlLine2"
        '
        'pnlLine1
        '
        Me.pnlLine1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.pnlLine1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.pnlLine1, "pnlLine1")
        Me.pnlLine1.Name = "pnlLine1"
        '
        'Form
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CausesValidation = False
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlLine1)
        Me.Controls.Add(Me.pnlLine2)
        Me.Controls.Add(Me.lblFirstLine)
        Me.Controls.Add(Me.lblFirstLineContent)
        Me.Controls.Add(Me.lblVisitWebSite)
        Me.Controls.Add(Me.lblBatches)
        Me.Controls.Add(Me.txtBatches)
        Me.Controls.Add(Me.lblRowCount)
        Me.Controls.Add(Me.cmdRegister)
        Me.Controls.Add(Me.pbrProgressBar)
        Me.Controls.Add(Me.lblBatch)
        Me.Controls.Add(Me.lblSource)
        Me.Controls.Add(Me.chbReplicateHeader)
        Me.Controls.Add(Me.chbHeader)
        Me.Controls.Add(Me.lblLinesPerBatch)
        Me.Controls.Add(Me.txtBatchSize)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdGo)
        Me.Controls.Add(Me.cmdBrowseBatch)
        Me.Controls.Add(Me.txtBatchFile)
        Me.Controls.Add(Me.txtSourceFile)
        Me.Controls.Add(Me.cmdBrowseSource)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents pbrProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblBatch As System.Windows.Forms.Label
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents chbReplicateHeader As System.Windows.Forms.CheckBox
    Friend WithEvents chbHeader As System.Windows.Forms.CheckBox
    Friend WithEvents lblLinesPerBatch As System.Windows.Forms.Label
    Friend WithEvents txtBatchSize As System.Windows.Forms.TextBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseBatch As System.Windows.Forms.Button
    Friend WithEvents txtBatchFile As System.Windows.Forms.TextBox
    Friend WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents lblRowCount As System.Windows.Forms.Label
    Friend WithEvents lblVisitWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents lblFirstLineContent As System.Windows.Forms.Label
    Friend WithEvents lblFirstLine As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseSource As System.Windows.Forms.Button
    Friend WithEvents txtBatches As System.Windows.Forms.TextBox
    Friend WithEvents lblBatches As System.Windows.Forms.Label
    Friend WithEvents pnlLine2 As System.Windows.Forms.Panel
    Friend WithEvents pnlLine1 As System.Windows.Forms.Panel

End Class
