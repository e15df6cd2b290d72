<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' 디자이너 지원에 필요한 메서드입니다.
    ''' 이 메서드의 내용을 코드 편집기로 수정하지 마십시오.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EixtXToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MyLocationMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabCtrl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblAz2 = New System.Windows.Forms.Label()
        Me.LbPrefix = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.TbPreset = New System.Windows.Forms.TextBox()
        Me.TbPrefix = New System.Windows.Forms.TextBox()
        Me.btnSTOP = New System.Windows.Forms.Button()
        Me.btnCCW = New System.Windows.Forms.Button()
        Me.btnCW = New System.Windows.Forms.Button()
        Me.lblAzimuth = New System.Windows.Forms.Label()
        Me.PbGreatCircle = New System.Windows.Forms.PictureBox()
        Me.COMPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TxbRx = New System.Windows.Forms.TextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabCtrl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.PbGreatCircle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileFToolStripMenuItem, Me.EditEToolStripMenuItem, Me.CalcCToolStripMenuItem, Me.HelpHToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(645, 26)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileFToolStripMenuItem
        '
        Me.FileFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EixtXToolStripMenuItem})
        Me.FileFToolStripMenuItem.Name = "FileFToolStripMenuItem"
        Me.FileFToolStripMenuItem.Size = New System.Drawing.Size(57, 22)
        Me.FileFToolStripMenuItem.Text = "File(&F)"
        '
        'EixtXToolStripMenuItem
        '
        Me.EixtXToolStripMenuItem.Name = "EixtXToolStripMenuItem"
        Me.EixtXToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.EixtXToolStripMenuItem.Text = "Eixt(&X)"
        '
        'EditEToolStripMenuItem
        '
        Me.EditEToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyLocationMToolStripMenuItem})
        Me.EditEToolStripMenuItem.Name = "EditEToolStripMenuItem"
        Me.EditEToolStripMenuItem.Size = New System.Drawing.Size(59, 22)
        Me.EditEToolStripMenuItem.Text = "Edit(&E)"
        '
        'MyLocationMToolStripMenuItem
        '
        Me.MyLocationMToolStripMenuItem.Name = "MyLocationMToolStripMenuItem"
        Me.MyLocationMToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.MyLocationMToolStripMenuItem.Text = "MyLocation(&M)"
        '
        'CalcCToolStripMenuItem
        '
        Me.CalcCToolStripMenuItem.Name = "CalcCToolStripMenuItem"
        Me.CalcCToolStripMenuItem.Size = New System.Drawing.Size(62, 22)
        Me.CalcCToolStripMenuItem.Text = "Calc(&C)"
        '
        'HelpHToolStripMenuItem
        '
        Me.HelpHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutAToolStripMenuItem})
        Me.HelpHToolStripMenuItem.Name = "HelpHToolStripMenuItem"
        Me.HelpHToolStripMenuItem.Size = New System.Drawing.Size(65, 22)
        Me.HelpHToolStripMenuItem.Text = "Help(&H)"
        '
        'AboutAToolStripMenuItem
        '
        Me.AboutAToolStripMenuItem.Name = "AboutAToolStripMenuItem"
        Me.AboutAToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.AboutAToolStripMenuItem.Text = "About(&A)"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabCtrl)
        Me.Panel1.Controls.Add(Me.lblAz2)
        Me.Panel1.Controls.Add(Me.LbPrefix)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.btnStart)
        Me.Panel1.Controls.Add(Me.TbPreset)
        Me.Panel1.Controls.Add(Me.TbPrefix)
        Me.Panel1.Controls.Add(Me.btnSTOP)
        Me.Panel1.Controls.Add(Me.btnCCW)
        Me.Panel1.Controls.Add(Me.btnCW)
        Me.Panel1.Controls.Add(Me.lblAzimuth)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 26)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(270, 376)
        Me.Panel1.TabIndex = 1
        '
        'TabCtrl
        '
        Me.TabCtrl.Controls.Add(Me.TabPage1)
        Me.TabCtrl.Controls.Add(Me.TabPage2)
        Me.TabCtrl.Controls.Add(Me.TabPage3)
        Me.TabCtrl.Controls.Add(Me.TabPage4)
        Me.TabCtrl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabCtrl.Location = New System.Drawing.Point(0, 0)
        Me.TabCtrl.Name = "TabCtrl"
        Me.TabCtrl.SelectedIndex = 0
        Me.TabCtrl.Size = New System.Drawing.Size(270, 60)
        Me.TabCtrl.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Cursor = System.Windows.Forms.Cursors.No
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(262, 34)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Base Tower"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "3 ele Yagi for 10/18/24MHz"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(262, 34)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "40m Tower"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Cursor = System.Windows.Forms.Cursors.No
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(139, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "2 ele Yagi for 7MHz"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Cursor = System.Windows.Forms.Cursors.No
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(262, 34)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Panza"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 17)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "9ele Yagi for 50MHz"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Cursor = System.Windows.Forms.Cursors.No
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(262, 34)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Peak Tower"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(20, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(209, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "11 ele Yagi for 14/21/28MHz"
        '
        'lblAz2
        '
        Me.lblAz2.AutoSize = True
        Me.lblAz2.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAz2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblAz2.Location = New System.Drawing.Point(171, 95)
        Me.lblAz2.Name = "lblAz2"
        Me.lblAz2.Size = New System.Drawing.Size(44, 23)
        Me.lblAz2.TabIndex = 10
        Me.lblAz2.Text = "(45)"
        '
        'LbPrefix
        '
        Me.LbPrefix.FormattingEnabled = True
        Me.LbPrefix.ItemHeight = 12
        Me.LbPrefix.Location = New System.Drawing.Point(3, 212)
        Me.LbPrefix.Name = "LbPrefix"
        Me.LbPrefix.Size = New System.Drawing.Size(264, 160)
        Me.LbPrefix.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(101, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Preset"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Prefix"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(193, 168)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(62, 24)
        Me.btnStart.TabIndex = 6
        Me.btnStart.Text = "START"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'TbPreset
        '
        Me.TbPreset.Location = New System.Drawing.Point(103, 173)
        Me.TbPreset.Name = "TbPreset"
        Me.TbPreset.Size = New System.Drawing.Size(60, 19)
        Me.TbPreset.TabIndex = 5
        '
        'TbPrefix
        '
        Me.TbPrefix.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TbPrefix.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.TbPrefix.Location = New System.Drawing.Point(12, 171)
        Me.TbPrefix.Name = "TbPrefix"
        Me.TbPrefix.Size = New System.Drawing.Size(60, 19)
        Me.TbPrefix.TabIndex = 4
        '
        'btnSTOP
        '
        Me.btnSTOP.Location = New System.Drawing.Point(78, 129)
        Me.btnSTOP.Name = "btnSTOP"
        Me.btnSTOP.Size = New System.Drawing.Size(107, 24)
        Me.btnSTOP.TabIndex = 3
        Me.btnSTOP.Text = "STOP"
        Me.btnSTOP.UseVisualStyleBackColor = True
        '
        'btnCCW
        '
        Me.btnCCW.Location = New System.Drawing.Point(193, 129)
        Me.btnCCW.Name = "btnCCW"
        Me.btnCCW.Size = New System.Drawing.Size(62, 24)
        Me.btnCCW.TabIndex = 2
        Me.btnCCW.Text = "CCW"
        Me.btnCCW.UseVisualStyleBackColor = True
        '
        'btnCW
        '
        Me.btnCW.Location = New System.Drawing.Point(10, 129)
        Me.btnCW.Name = "btnCW"
        Me.btnCW.Size = New System.Drawing.Size(62, 24)
        Me.btnCW.TabIndex = 1
        Me.btnCW.Text = "CW"
        Me.btnCW.UseVisualStyleBackColor = True
        '
        'lblAzimuth
        '
        Me.lblAzimuth.AutoSize = True
        Me.lblAzimuth.Font = New System.Drawing.Font("メイリオ", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAzimuth.Location = New System.Drawing.Point(82, 74)
        Me.lblAzimuth.Name = "lblAzimuth"
        Me.lblAzimuth.Size = New System.Drawing.Size(95, 52)
        Me.lblAzimuth.TabIndex = 0
        Me.lblAzimuth.Text = "123"
        '
        'PbGreatCircle
        '
        Me.PbGreatCircle.Location = New System.Drawing.Point(270, 26)
        Me.PbGreatCircle.Name = "PbGreatCircle"
        Me.PbGreatCircle.Size = New System.Drawing.Size(375, 375)
        Me.PbGreatCircle.TabIndex = 2
        Me.PbGreatCircle.TabStop = False
        '
        'COMPort1
        '
        Me.COMPort1.BaudRate = 1200
        Me.COMPort1.PortName = "COM100"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'TxbRx
        '
        Me.TxbRx.Location = New System.Drawing.Point(330, 167)
        Me.TxbRx.Multiline = True
        Me.TxbRx.Name = "TxbRx"
        Me.TxbRx.Size = New System.Drawing.Size(247, 98)
        Me.TxbRx.TabIndex = 11
        Me.TxbRx.TabStop = False
        Me.TxbRx.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 402)
        Me.Controls.Add(Me.TxbRx)
        Me.Controls.Add(Me.PbGreatCircle)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "RC4"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabCtrl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.PbGreatCircle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LbPrefix As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents TbPreset As System.Windows.Forms.TextBox
    Friend WithEvents TbPrefix As System.Windows.Forms.TextBox
    Friend WithEvents btnSTOP As System.Windows.Forms.Button
    Friend WithEvents btnCCW As System.Windows.Forms.Button
    Friend WithEvents btnCW As System.Windows.Forms.Button
    Friend WithEvents lblAzimuth As System.Windows.Forms.Label
    Friend WithEvents PbGreatCircle As System.Windows.Forms.PictureBox
    Friend WithEvents FileFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MyLocationMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblAz2 As System.Windows.Forms.Label
    Friend WithEvents COMPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TxbRx As System.Windows.Forms.TextBox
    Friend WithEvents HelpHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EixtXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
