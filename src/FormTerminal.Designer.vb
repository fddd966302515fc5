<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTerminal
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTerminal))
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ButtonConfig = New System.Windows.Forms.Button()
        Me.ComboBoxDeviceName = New System.Windows.Forms.ComboBox()
        Me.ToolStripStatusRead = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusRlsd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusWrite = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusCts = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusDsr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusRing = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblBreak = New System.Windows.Forms.Label()
        Me.lblRxFrame = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblRxOverrun = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblRxOverflow = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblRxParity = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblTxFull = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblRxErr = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComPort = New Winsoft.ComPort.ComPort(Me.components)
        Me.TimerBaudChange = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TimerTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTimeoutClearDataLog = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblClearDataLog = New System.Windows.Forms.Label()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ComPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Location = New System.Drawing.Point(338, 128)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOpen.TabIndex = 13
        Me.ButtonOpen.Text = "Open"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        Me.ButtonOpen.Visible = False
        '
        'ButtonConfig
        '
        Me.ButtonConfig.Location = New System.Drawing.Point(338, 104)
        Me.ButtonConfig.Name = "ButtonConfig"
        Me.ButtonConfig.Size = New System.Drawing.Size(75, 23)
        Me.ButtonConfig.TabIndex = 12
        Me.ButtonConfig.Text = "Config ..."
        Me.ButtonConfig.UseVisualStyleBackColor = True
        Me.ButtonConfig.Visible = False
        '
        'ComboBoxDeviceName
        '
        Me.ComboBoxDeviceName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDeviceName.FormattingEnabled = True
        Me.ComboBoxDeviceName.Location = New System.Drawing.Point(34, 130)
        Me.ComboBoxDeviceName.Name = "ComboBoxDeviceName"
        Me.ComboBoxDeviceName.Size = New System.Drawing.Size(90, 21)
        Me.ComboBoxDeviceName.Sorted = True
        Me.ComboBoxDeviceName.TabIndex = 11
        '
        'ToolStripStatusRead
        '
        Me.ToolStripStatusRead.AutoSize = False
        Me.ToolStripStatusRead.Name = "ToolStripStatusRead"
        Me.ToolStripStatusRead.Size = New System.Drawing.Size(130, 17)
        Me.ToolStripStatusRead.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusRlsd
        '
        Me.ToolStripStatusRlsd.AutoSize = False
        Me.ToolStripStatusRlsd.Name = "ToolStripStatusRlsd"
        Me.ToolStripStatusRlsd.Size = New System.Drawing.Size(70, 17)
        Me.ToolStripStatusRlsd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusWrite
        '
        Me.ToolStripStatusWrite.AutoSize = False
        Me.ToolStripStatusWrite.Name = "ToolStripStatusWrite"
        Me.ToolStripStatusWrite.Size = New System.Drawing.Size(130, 17)
        Me.ToolStripStatusWrite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusRead, Me.ToolStripStatusWrite, Me.ToolStripStatusCts, Me.ToolStripStatusDsr, Me.ToolStripStatusRing, Me.ToolStripStatusRlsd})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 365)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(434, 22)
        Me.StatusStrip.SizingGrip = False
        Me.StatusStrip.TabIndex = 10
        '
        'ToolStripStatusCts
        '
        Me.ToolStripStatusCts.AutoSize = False
        Me.ToolStripStatusCts.Name = "ToolStripStatusCts"
        Me.ToolStripStatusCts.Size = New System.Drawing.Size(70, 17)
        Me.ToolStripStatusCts.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusDsr
        '
        Me.ToolStripStatusDsr.AutoSize = False
        Me.ToolStripStatusDsr.Name = "ToolStripStatusDsr"
        Me.ToolStripStatusDsr.Size = New System.Drawing.Size(70, 17)
        Me.ToolStripStatusDsr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusRing
        '
        Me.ToolStripStatusRing.AutoSize = False
        Me.ToolStripStatusRing.Name = "ToolStripStatusRing"
        Me.ToolStripStatusRing.Size = New System.Drawing.Size(70, 17)
        Me.ToolStripStatusRing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(34, 202)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(157, 61)
        Me.btnRead.TabIndex = 14
        Me.btnRead.Text = "Read Data Log"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'BtnClear
        '
        Me.BtnClear.Location = New System.Drawing.Point(34, 275)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(157, 61)
        Me.BtnClear.TabIndex = 15
        Me.BtnClear.Text = "Clear Data Log"
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Break:"
        '
        'lblBreak
        '
        Me.lblBreak.AutoSize = True
        Me.lblBreak.Location = New System.Drawing.Point(99, 25)
        Me.lblBreak.Name = "lblBreak"
        Me.lblBreak.Size = New System.Drawing.Size(13, 13)
        Me.lblBreak.TabIndex = 17
        Me.lblBreak.Text = "0"
        '
        'lblRxFrame
        '
        Me.lblRxFrame.AutoSize = True
        Me.lblRxFrame.Location = New System.Drawing.Point(99, 41)
        Me.lblRxFrame.Name = "lblRxFrame"
        Me.lblRxFrame.Size = New System.Drawing.Size(13, 13)
        Me.lblRxFrame.TabIndex = 19
        Me.lblRxFrame.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "RxFrame:"
        '
        'lblRxOverrun
        '
        Me.lblRxOverrun.AutoSize = True
        Me.lblRxOverrun.Location = New System.Drawing.Point(99, 55)
        Me.lblRxOverrun.Name = "lblRxOverrun"
        Me.lblRxOverrun.Size = New System.Drawing.Size(13, 13)
        Me.lblRxOverrun.TabIndex = 21
        Me.lblRxOverrun.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "RxOverrun:"
        '
        'lblRxOverflow
        '
        Me.lblRxOverflow.AutoSize = True
        Me.lblRxOverflow.Location = New System.Drawing.Point(99, 69)
        Me.lblRxOverflow.Name = "lblRxOverflow"
        Me.lblRxOverflow.Size = New System.Drawing.Size(13, 13)
        Me.lblRxOverflow.TabIndex = 23
        Me.lblRxOverflow.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "RxOverflow:"
        '
        'lblRxParity
        '
        Me.lblRxParity.AutoSize = True
        Me.lblRxParity.Location = New System.Drawing.Point(99, 84)
        Me.lblRxParity.Name = "lblRxParity"
        Me.lblRxParity.Size = New System.Drawing.Size(13, 13)
        Me.lblRxParity.TabIndex = 25
        Me.lblRxParity.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(24, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "RxParity:"
        '
        'lblTxFull
        '
        Me.lblTxFull.AutoSize = True
        Me.lblTxFull.Location = New System.Drawing.Point(99, 99)
        Me.lblTxFull.Name = "lblTxFull"
        Me.lblTxFull.Size = New System.Drawing.Size(13, 13)
        Me.lblTxFull.TabIndex = 27
        Me.lblTxFull.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(24, 99)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "TxFull:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblRxErr)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblTxFull)
        Me.GroupBox1.Controls.Add(Me.lblBreak)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblRxParity)
        Me.GroupBox1.Controls.Add(Me.lblRxFrame)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblRxOverflow)
        Me.GroupBox1.Controls.Add(Me.lblRxOverrun)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(255, 195)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(158, 141)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Com Errors"
        '
        'lblRxErr
        '
        Me.lblRxErr.AutoSize = True
        Me.lblRxErr.Location = New System.Drawing.Point(99, 114)
        Me.lblRxErr.Name = "lblRxErr"
        Me.lblRxErr.Size = New System.Drawing.Size(13, 13)
        Me.lblRxErr.TabIndex = 29
        Me.lblRxErr.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(24, 114)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(36, 13)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "RxErr:"
        '
        'ComPort
        '
        Me.ComPort.BufferSizes.Input = 8192
        '
        'TimerBaudChange
        '
        Me.TimerBaudChange.Interval = 1500
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(434, 103)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 29
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Com Port"
        '
        'TimerTimeout
        '
        Me.TimerTimeout.Interval = 3000
        '
        'TimerTimeoutClearDataLog
        '
        Me.TimerTimeoutClearDataLog.Interval = 500
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(141, 168)
        Me.ProgressBar1.Maximum = 30
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(272, 14)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 31
        Me.ProgressBar1.UseWaitCursor = True
        Me.ProgressBar1.Visible = False
        '
        'lblClearDataLog
        '
        Me.lblClearDataLog.AutoSize = True
        Me.lblClearDataLog.ForeColor = System.Drawing.Color.Blue
        Me.lblClearDataLog.Location = New System.Drawing.Point(34, 168)
        Me.lblClearDataLog.Name = "lblClearDataLog"
        Me.lblClearDataLog.Size = New System.Drawing.Size(101, 13)
        Me.lblClearDataLog.TabIndex = 33
        Me.lblClearDataLog.Text = "Clearing Data Log..."
        Me.lblClearDataLog.Visible = False
        '
        'FormTerminal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 387)
        Me.Controls.Add(Me.lblClearDataLog)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnClear)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.ButtonConfig)
        Me.Controls.Add(Me.ComboBoxDeviceName)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTerminal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZENRATRA Datalog Retriever"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ComPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonConfig As System.Windows.Forms.Button
    Friend WithEvents ComboBoxDeviceName As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripStatusRead As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusRlsd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusWrite As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusCts As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusDsr As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusRing As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblBreak As System.Windows.Forms.Label
    Friend WithEvents lblRxFrame As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblRxOverrun As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblRxOverflow As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblRxParity As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTxFull As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComPort As Winsoft.ComPort.ComPort
    Friend WithEvents TimerBaudChange As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblRxErr As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TimerTimeout As System.Windows.Forms.Timer
    Friend WithEvents TimerTimeoutClearDataLog As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblClearDataLog As System.Windows.Forms.Label

End Class
