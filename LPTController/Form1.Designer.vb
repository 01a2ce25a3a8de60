<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDriver = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.cmbAddress = New System.Windows.Forms.ComboBox()
        Me.lblData = New System.Windows.Forms.Label()
        Me.grpData = New System.Windows.Forms.GroupBox()
        Me.flpData = New System.Windows.Forms.FlowLayoutPanel()
        Me.grpControl = New System.Windows.Forms.GroupBox()
        Me.flpControl = New System.Windows.Forms.FlowLayoutPanel()
        Me.grpStatus = New System.Windows.Forms.GroupBox()
        Me.flpStatus = New System.Windows.Forms.FlowLayoutPanel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MainMenu1.SuspendLayout()
        Me.grpData.SuspendLayout()
        Me.grpControl.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(440, 24)
        Me.MainMenu1.TabIndex = 0
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(52, 20)
        Me.mnuHelp.Text = "About"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(107, 22)
        Me.mnuHelpAbout.Text = "About"
        '
        'lblDriver
        '
        Me.lblDriver.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDriver.Location = New System.Drawing.Point(0, 24)
        Me.lblDriver.Name = "lblDriver"
        Me.lblDriver.Size = New System.Drawing.Size(440, 20)
        Me.lblDriver.TabIndex = 1
        '
        'lblAddress
        '
        Me.lblAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAddress.Location = New System.Drawing.Point(0, 44)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(440, 20)
        Me.lblAddress.UseMnemonic = False
        Me.lblAddress.TabIndex = 2
        '
        'cmbAddress
        '
        Me.cmbAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAddress.Location = New System.Drawing.Point(0, 64)
        Me.cmbAddress.Name = "cmbAddress"
        Me.cmbAddress.Size = New System.Drawing.Size(440, 21)
        Me.cmbAddress.TabIndex = 3
        '
        'lblData
        '
        Me.lblData.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblData.Location = New System.Drawing.Point(0, 85)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(440, 20)
        Me.lblData.UseMnemonic = False
        Me.lblData.TabIndex = 4
        '
        'grpData
        '
        Me.grpData.Controls.Add(Me.flpData)
        Me.grpData.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpData.Location = New System.Drawing.Point(0, 105)
        Me.grpData.Name = "grpData"
        Me.grpData.Size = New System.Drawing.Size(440, 50)
        Me.grpData.TabIndex = 5
        Me.grpData.Text = "Data (D0-D7)"
        '
        'flpData
        '
        Me.flpData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpData.Name = "flpData"
        '
        'grpControl
        '
        Me.grpControl.Controls.Add(Me.flpControl)
        Me.grpControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpControl.Location = New System.Drawing.Point(0, 155)
        Me.grpControl.Name = "grpControl"
        Me.grpControl.Size = New System.Drawing.Size(440, 50)
        Me.grpControl.TabIndex = 6
        Me.grpControl.Text = "Control (C0-C7)"
        '
        'flpControl
        '
        Me.flpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpControl.Name = "flpControl"
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.flpStatus)
        Me.grpStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpStatus.Location = New System.Drawing.Point(0, 205)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(440, 50)
        Me.grpStatus.TabIndex = 7
        Me.grpStatus.Text = "Status (S0-S7)"
        '
        'flpStatus
        '
        Me.flpStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpStatus.Name = "flpStatus"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 250
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 260)
        Me.Controls.Add(Me.grpStatus)
        Me.Controls.Add(Me.grpControl)
        Me.Controls.Add(Me.grpData)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.cmbAddress)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.lblDriver)
        Me.Controls.Add(Me.MainMenu1)
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LPT Controller"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.grpData.ResumeLayout(False)
        Me.grpControl.ResumeLayout(False)
        Me.grpStatus.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDriver As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents cmbAddress As System.Windows.Forms.ComboBox
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents grpData As System.Windows.Forms.GroupBox
    Friend WithEvents flpData As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents grpControl As System.Windows.Forms.GroupBox
    Friend WithEvents flpControl As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    Friend WithEvents flpStatus As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
