<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuSendFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInputSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInput3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.mnuInputSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.mnuInputNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuInput = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSend = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInput1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuInputHorizontalScrolling = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInput2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuRecentFile = New MostRecentlyFilesLib.MostRecentlyFiles()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuInputExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuListen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOutputHorizontalScrolling = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutput1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOutputNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutputOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutputSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutputSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOutput2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuRecentFileOutput = New MostRecentlyFilesLib.MostRecentlyFiles()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbInput = New System.Windows.Forms.ComboBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnSendFile = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbPortName = New System.Windows.Forms.ComboBox()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.ComPort = New RS232Controller.SerialPortEx(Me.components)
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.MainMenu1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuSendFile
        '
        Me.mnuSendFile.Name = "mnuSendFile"
        Me.mnuSendFile.Size = New System.Drawing.Size(178, 22)
        Me.mnuSendFile.Text = "Send File"
        '
        'mnuInputSaveAs
        '
        Me.mnuInputSaveAs.Name = "mnuInputSaveAs"
        Me.mnuInputSaveAs.Size = New System.Drawing.Size(178, 22)
        Me.mnuInputSaveAs.Text = "Save As"
        '
        'mnuInput3
        '
        Me.mnuInput3.Name = "mnuInput3"
        Me.mnuInput3.Size = New System.Drawing.Size(175, 6)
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
        'txtOutput
        '
        Me.txtOutput.AcceptsReturn = True
        Me.txtOutput.BackColor = System.Drawing.SystemColors.Window
        Me.txtOutput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtOutput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOutput.Location = New System.Drawing.Point(0, 152)
        Me.txtOutput.MaxLength = 0
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutput.Size = New System.Drawing.Size(323, 361)
        Me.txtOutput.TabIndex = 5
        Me.txtOutput.WordWrap = False
        '
        'mnuInputSave
        '
        Me.mnuInputSave.Name = "mnuInputSave"
        Me.mnuInputSave.Size = New System.Drawing.Size(178, 22)
        Me.mnuInputSave.Text = "Save"
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(0, 24)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl1.Size = New System.Drawing.Size(523, 15)
        Me.lbl1.TabIndex = 7
        Me.lbl1.Text = "Command to Send:"
        '
        'mnuInputNew
        '
        Me.mnuInputNew.Name = "mnuInputNew"
        Me.mnuInputNew.Size = New System.Drawing.Size(178, 22)
        Me.mnuInputNew.Text = "Clear"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInput, Me.mnuOutput, Me.mnuHelp})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(523, 24)
        Me.MainMenu1.TabIndex = 9
        '
        'mnuInput
        '
        Me.mnuInput.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSend, Me.mnuInput1, Me.mnuInputHorizontalScrolling, Me.mnuInput2, Me.mnuInputNew, Me.mnuSendFile, Me.mnuInputSave, Me.mnuInputSaveAs, Me.mnuInput3, Me.menuRecentFile, Me.ToolStripSeparator1, Me.mnuInputExit})
        Me.mnuInput.Name = "mnuInput"
        Me.mnuInput.Size = New System.Drawing.Size(47, 20)
        Me.mnuInput.Text = "Input"
        '
        'mnuSend
        '
        Me.mnuSend.Name = "mnuSend"
        Me.mnuSend.Size = New System.Drawing.Size(178, 22)
        Me.mnuSend.Text = "Send"
        '
        'mnuInput1
        '
        Me.mnuInput1.Name = "mnuInput1"
        Me.mnuInput1.Size = New System.Drawing.Size(175, 6)
        '
        'mnuInputHorizontalScrolling
        '
        Me.mnuInputHorizontalScrolling.CheckOnClick = True
        Me.mnuInputHorizontalScrolling.Name = "mnuInputHorizontalScrolling"
        Me.mnuInputHorizontalScrolling.Size = New System.Drawing.Size(178, 22)
        Me.mnuInputHorizontalScrolling.Text = "Horizontal Scrolling"
        '
        'mnuInput2
        '
        Me.mnuInput2.Name = "mnuInput2"
        Me.mnuInput2.Size = New System.Drawing.Size(175, 6)
        '
        'menuRecentFile
        '
        Me.menuRecentFile.Files = My.MySettings.Default.InputMRU
        Me.menuRecentFile.Name = "menuRecentFile"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(175, 6)
        '
        'mnuInputExit
        '
        Me.mnuInputExit.Name = "mnuInputExit"
        Me.mnuInputExit.Size = New System.Drawing.Size(178, 22)
        Me.mnuInputExit.Text = "Exit"
        '
        'mnuOutput
        '
        Me.mnuOutput.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuListen, Me.ToolStripSeparator2, Me.mnuOutputHorizontalScrolling, Me.mnuOutput1, Me.mnuOutputNew, Me.mnuOutputOpen, Me.mnuOutputSave, Me.mnuOutputSaveAs, Me.mnuOutput2, Me.menuRecentFileOutput})
        Me.mnuOutput.Name = "mnuOutput"
        Me.mnuOutput.Size = New System.Drawing.Size(57, 20)
        Me.mnuOutput.Text = "Output"
        '
        'mnuListen
        '
        Me.mnuListen.CheckOnClick = True
        Me.mnuListen.Name = "mnuListen"
        Me.mnuListen.Size = New System.Drawing.Size(178, 22)
        Me.mnuListen.Text = "Listen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(175, 6)
        '
        'mnuOutputHorizontalScrolling
        '
        Me.mnuOutputHorizontalScrolling.Checked = True
        Me.mnuOutputHorizontalScrolling.CheckOnClick = True
        Me.mnuOutputHorizontalScrolling.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuOutputHorizontalScrolling.Name = "mnuOutputHorizontalScrolling"
        Me.mnuOutputHorizontalScrolling.Size = New System.Drawing.Size(178, 22)
        Me.mnuOutputHorizontalScrolling.Text = "Horizontal Scrolling"
        '
        'mnuOutput1
        '
        Me.mnuOutput1.Name = "mnuOutput1"
        Me.mnuOutput1.Size = New System.Drawing.Size(175, 6)
        '
        'mnuOutputNew
        '
        Me.mnuOutputNew.Name = "mnuOutputNew"
        Me.mnuOutputNew.Size = New System.Drawing.Size(178, 22)
        Me.mnuOutputNew.Text = "Clear"
        '
        'mnuOutputOpen
        '
        Me.mnuOutputOpen.Name = "mnuOutputOpen"
        Me.mnuOutputOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOutputOpen.Size = New System.Drawing.Size(178, 22)
        Me.mnuOutputOpen.Text = "&Open..."
        '
        'mnuOutputSave
        '
        Me.mnuOutputSave.Name = "mnuOutputSave"
        Me.mnuOutputSave.Size = New System.Drawing.Size(178, 22)
        Me.mnuOutputSave.Text = "Save"
        '
        'mnuOutputSaveAs
        '
        Me.mnuOutputSaveAs.Name = "mnuOutputSaveAs"
        Me.mnuOutputSaveAs.Size = New System.Drawing.Size(178, 22)
        Me.mnuOutputSaveAs.Text = "Save As"
        '
        'mnuOutput2
        '
        Me.mnuOutput2.Name = "mnuOutput2"
        Me.mnuOutput2.Size = New System.Drawing.Size(175, 6)
        '
        'menuRecentFileOutput
        '
        Me.menuRecentFileOutput.Files = My.MySettings.Default.OutputMRU
        Me.menuRecentFileOutput.Name = "menuRecentFileOutput"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(323, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Machine Output:"
        '
        'cmbInput
        '
        Me.cmbInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbInput.FormattingEnabled = True
        Me.cmbInput.Location = New System.Drawing.Point(3, 3)
        Me.cmbInput.Name = "cmbInput"
        Me.cmbInput.Size = New System.Drawing.Size(152, 21)
        Me.cmbInput.TabIndex = 10
        '
        'btnSend
        '
        Me.btnSend.AutoSize = True
        Me.btnSend.Location = New System.Drawing.Point(161, 3)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(91, 23)
        Me.btnSend.TabIndex = 11
        Me.btnSend.Text = "Send Command"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnSendFile
        '
        Me.btnSendFile.AutoSize = True
        Me.btnSendFile.Location = New System.Drawing.Point(258, 3)
        Me.btnSendFile.Name = "btnSendFile"
        Me.btnSendFile.Size = New System.Drawing.Size(62, 23)
        Me.btnSendFile.TabIndex = 12
        Me.btnSendFile.Text = "Send File"
        Me.btnSendFile.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.cmbInput, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSend, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSendFile, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 39)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(323, 29)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "txt"
        Me.OpenFileDialog1.Filter = "Text Files(*.txt)|*.txt"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "txt"
        Me.SaveFileDialog1.Filter = "Text Files(*.txt)|*.txt"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 27)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Port Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbPortName, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PropertyGrid1, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(323, 39)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 474)
        Me.TableLayoutPanel2.TabIndex = 18
        '
        'cmbPortName
        '
        Me.cmbPortName.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "PortName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cmbPortName.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbPortName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPortName.FormattingEnabled = True
        Me.cmbPortName.Location = New System.Drawing.Point(66, 3)
        Me.cmbPortName.Name = "cmbPortName"
        Me.cmbPortName.Size = New System.Drawing.Size(131, 21)
        Me.cmbPortName.TabIndex = 16
        Me.cmbPortName.Text = My.MySettings.Default.PortName
        '
        'PropertyGrid1
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.PropertyGrid1, 2)
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(3, 30)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.SelectedObject = Me.ComPort
        Me.PropertyGrid1.Size = New System.Drawing.Size(194, 441)
        Me.PropertyGrid1.TabIndex = 15
        '
        'ComPort
        '
        Me.ComPort.AppendToSend = My.MySettings.Default.AppendToSend
        Me.ComPort.BaudRate = My.MySettings.Default.BaudRate
        Me.ComPort.DataBits = My.MySettings.Default.DataBits
        Me.ComPort.DiscardNull = My.MySettings.Default.DiscardNull
        Me.ComPort.DtrEnable = My.MySettings.Default.DtrEnable
        Me.ComPort.Handshake = My.MySettings.Default.Handshake
        Me.ComPort.HexOutput = My.MySettings.Default.HexOutput
        Me.ComPort.Parity = My.MySettings.Default.Parity
        Me.ComPort.ParityReplace = My.MySettings.Default.ParityReplace
        Me.ComPort.ReadTimeout = My.MySettings.Default.ReadTimeout
        Me.ComPort.RtsEnable = My.MySettings.Default.RtsEnable
        Me.ComPort.SendEcho = My.MySettings.Default.SendEcho
        Me.ComPort.StopBits = My.MySettings.Default.StopBits
        Me.ComPort.WriteBufferSize = My.MySettings.Default.WriteBufferSize
        Me.ComPort.WriteTimeout = My.MySettings.Default.WriteTimeout
        '
        'txtInput
        '
        Me.txtInput.AcceptsReturn = True
        Me.txtInput.BackColor = System.Drawing.SystemColors.Window
        Me.txtInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInput.DataBindings.Add(New System.Windows.Forms.Binding("ScrollBars", My.MySettings.Default, "InputScrollBars", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtInput.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInput.Location = New System.Drawing.Point(0, 68)
        Me.txtInput.MaxLength = 0
        Me.txtInput.Multiline = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInput.ScrollBars = My.MySettings.Default.InputScrollBars
        Me.txtInput.Size = New System.Drawing.Size(323, 69)
        Me.txtInput.TabIndex = 6
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnSend
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 513)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RS232 Cotroler"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents mnuSendFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInputSaveAs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInput3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ComPort As SerialPortEx
    Public WithEvents txtOutput As System.Windows.Forms.TextBox
    Public WithEvents txtInput As System.Windows.Forms.TextBox
    Public WithEvents mnuInputSave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents lbl1 As System.Windows.Forms.Label
    Public WithEvents mnuInputNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuOutput As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutputHorizontalScrolling As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutput1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuOutputNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutputSave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutputSaveAs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuOutput2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuInput As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSend As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInput1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuInputHorizontalScrolling As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuInput2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbInput As System.Windows.Forms.ComboBox
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnSendFile As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmbPortName As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents mnuInputExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuRecentFile As MostRecentlyFilesLib.MostRecentlyFiles
    Private WithEvents menuRecentFileOutput As MostRecentlyFilesLib.MostRecentlyFiles
    Private WithEvents mnuOutputOpen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuListen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
