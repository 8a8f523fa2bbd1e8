Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents textLine1 As System.Windows.Forms.TextBox
    Friend WithEvents textTime1 As System.Windows.Forms.TextBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents textPhone1 As System.Windows.Forms.TextBox
    Friend WithEvents textName1 As System.Windows.Forms.TextBox
    Friend WithEvents textName2 As System.Windows.Forms.TextBox
    Friend WithEvents linkBcolor As System.Windows.Forms.LinkLabel
    Friend WithEvents textPhone2 As System.Windows.Forms.TextBox
    Friend WithEvents textTime2 As System.Windows.Forms.TextBox
    Friend WithEvents textLine2 As System.Windows.Forms.TextBox
    Friend WithEvents linkColor As System.Windows.Forms.LinkLabel
    Friend WithEvents textName3 As System.Windows.Forms.TextBox
    Friend WithEvents textPhone3 As System.Windows.Forms.TextBox
    Friend WithEvents textTime3 As System.Windows.Forms.TextBox
    Friend WithEvents textLine3 As System.Windows.Forms.TextBox
    Friend WithEvents checkSender As System.Windows.Forms.CheckBox
    Friend WithEvents textName4 As System.Windows.Forms.TextBox
    Friend WithEvents textPhone4 As System.Windows.Forms.TextBox
    Friend WithEvents textTime4 As System.Windows.Forms.TextBox
    Friend WithEvents textPort As System.Windows.Forms.TextBox
    Friend WithEvents textLine4 As System.Windows.Forms.TextBox
    Friend WithEvents labelVT As System.Windows.Forms.LinkLabel
    Friend WithEvents toggleBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents toggleBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents toggleBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents toggleBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents toggleBox0 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents checkLog As System.Windows.Forms.CheckBox
    Friend WithEvents checkPop As System.Windows.Forms.CheckBox
    Friend WithEvents textLog As System.Windows.Forms.TextBox
    Friend WithEvents checkBroadcast As System.Windows.Forms.CheckBox
    Friend WithEvents linkSize As System.Windows.Forms.LinkLabel
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents trayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents iconMenu As System.Windows.Forms.ContextMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.textLine1 = New System.Windows.Forms.TextBox
        Me.textTime1 = New System.Windows.Forms.TextBox
        Me.textPhone1 = New System.Windows.Forms.TextBox
        Me.textName1 = New System.Windows.Forms.TextBox
        Me.textName2 = New System.Windows.Forms.TextBox
        Me.textPhone2 = New System.Windows.Forms.TextBox
        Me.textTime2 = New System.Windows.Forms.TextBox
        Me.textLine2 = New System.Windows.Forms.TextBox
        Me.textName3 = New System.Windows.Forms.TextBox
        Me.textPhone3 = New System.Windows.Forms.TextBox
        Me.textTime3 = New System.Windows.Forms.TextBox
        Me.textLine3 = New System.Windows.Forms.TextBox
        Me.textName4 = New System.Windows.Forms.TextBox
        Me.textPhone4 = New System.Windows.Forms.TextBox
        Me.textTime4 = New System.Windows.Forms.TextBox
        Me.textLine4 = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label10 = New System.Windows.Forms.Label
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.linkBcolor = New System.Windows.Forms.LinkLabel
        Me.toggleBox1 = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.checkSender = New System.Windows.Forms.CheckBox
        Me.checkBroadcast = New System.Windows.Forms.CheckBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.textPort = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.labelVT = New System.Windows.Forms.LinkLabel
        Me.checkLog = New System.Windows.Forms.CheckBox
        Me.textLog = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.toggleBox7 = New System.Windows.Forms.CheckBox
        Me.toggleBox4 = New System.Windows.Forms.CheckBox
        Me.toggleBox8 = New System.Windows.Forms.CheckBox
        Me.toggleBox6 = New System.Windows.Forms.CheckBox
        Me.toggleBox5 = New System.Windows.Forms.CheckBox
        Me.toggleBox10 = New System.Windows.Forms.CheckBox
        Me.toggleBox9 = New System.Windows.Forms.CheckBox
        Me.toggleBox3 = New System.Windows.Forms.CheckBox
        Me.toggleBox2 = New System.Windows.Forms.CheckBox
        Me.toggleBox0 = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.linkColor = New System.Windows.Forms.LinkLabel
        Me.checkPop = New System.Windows.Forms.CheckBox
        Me.linkSize = New System.Windows.Forms.LinkLabel
        Me.trayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.iconMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Line"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(31, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Time"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(96, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Phone Number"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(192, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Name"
        '
        'textLine1
        '
        Me.textLine1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textLine1.ForeColor = System.Drawing.Color.Black
        Me.textLine1.Location = New System.Drawing.Point(0, 23)
        Me.textLine1.Name = "textLine1"
        Me.textLine1.Size = New System.Drawing.Size(24, 20)
        Me.textLine1.TabIndex = 4
        Me.textLine1.Text = ""
        '
        'textTime1
        '
        Me.textTime1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textTime1.ForeColor = System.Drawing.Color.Black
        Me.textTime1.Location = New System.Drawing.Point(32, 23)
        Me.textTime1.Name = "textTime1"
        Me.textTime1.Size = New System.Drawing.Size(56, 20)
        Me.textTime1.TabIndex = 5
        Me.textTime1.Text = ""
        '
        'textPhone1
        '
        Me.textPhone1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textPhone1.ForeColor = System.Drawing.Color.Black
        Me.textPhone1.Location = New System.Drawing.Point(96, 23)
        Me.textPhone1.Name = "textPhone1"
        Me.textPhone1.Size = New System.Drawing.Size(88, 20)
        Me.textPhone1.TabIndex = 6
        Me.textPhone1.Text = ""
        '
        'textName1
        '
        Me.textName1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textName1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textName1.ForeColor = System.Drawing.Color.Black
        Me.textName1.Location = New System.Drawing.Point(192, 23)
        Me.textName1.Name = "textName1"
        Me.textName1.Size = New System.Drawing.Size(160, 20)
        Me.textName1.TabIndex = 7
        Me.textName1.Text = ""
        '
        'textName2
        '
        Me.textName2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textName2.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textName2.ForeColor = System.Drawing.Color.Black
        Me.textName2.Location = New System.Drawing.Point(192, 47)
        Me.textName2.Name = "textName2"
        Me.textName2.Size = New System.Drawing.Size(160, 20)
        Me.textName2.TabIndex = 11
        Me.textName2.Text = ""
        '
        'textPhone2
        '
        Me.textPhone2.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textPhone2.ForeColor = System.Drawing.Color.Black
        Me.textPhone2.Location = New System.Drawing.Point(96, 47)
        Me.textPhone2.Name = "textPhone2"
        Me.textPhone2.Size = New System.Drawing.Size(88, 20)
        Me.textPhone2.TabIndex = 10
        Me.textPhone2.Text = ""
        '
        'textTime2
        '
        Me.textTime2.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textTime2.ForeColor = System.Drawing.Color.Black
        Me.textTime2.Location = New System.Drawing.Point(32, 47)
        Me.textTime2.Name = "textTime2"
        Me.textTime2.Size = New System.Drawing.Size(56, 20)
        Me.textTime2.TabIndex = 9
        Me.textTime2.Text = ""
        '
        'textLine2
        '
        Me.textLine2.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textLine2.ForeColor = System.Drawing.Color.Black
        Me.textLine2.Location = New System.Drawing.Point(0, 47)
        Me.textLine2.Name = "textLine2"
        Me.textLine2.Size = New System.Drawing.Size(24, 20)
        Me.textLine2.TabIndex = 8
        Me.textLine2.Text = ""
        '
        'textName3
        '
        Me.textName3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textName3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textName3.ForeColor = System.Drawing.Color.Black
        Me.textName3.Location = New System.Drawing.Point(192, 71)
        Me.textName3.Name = "textName3"
        Me.textName3.Size = New System.Drawing.Size(160, 20)
        Me.textName3.TabIndex = 15
        Me.textName3.Text = ""
        '
        'textPhone3
        '
        Me.textPhone3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textPhone3.ForeColor = System.Drawing.Color.Black
        Me.textPhone3.Location = New System.Drawing.Point(96, 71)
        Me.textPhone3.Name = "textPhone3"
        Me.textPhone3.Size = New System.Drawing.Size(88, 20)
        Me.textPhone3.TabIndex = 14
        Me.textPhone3.Text = ""
        '
        'textTime3
        '
        Me.textTime3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textTime3.ForeColor = System.Drawing.Color.Black
        Me.textTime3.Location = New System.Drawing.Point(32, 71)
        Me.textTime3.Name = "textTime3"
        Me.textTime3.Size = New System.Drawing.Size(56, 20)
        Me.textTime3.TabIndex = 13
        Me.textTime3.Text = ""
        '
        'textLine3
        '
        Me.textLine3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textLine3.ForeColor = System.Drawing.Color.Black
        Me.textLine3.Location = New System.Drawing.Point(0, 71)
        Me.textLine3.Name = "textLine3"
        Me.textLine3.Size = New System.Drawing.Size(24, 20)
        Me.textLine3.TabIndex = 12
        Me.textLine3.Text = ""
        '
        'textName4
        '
        Me.textName4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textName4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textName4.ForeColor = System.Drawing.Color.Black
        Me.textName4.Location = New System.Drawing.Point(192, 95)
        Me.textName4.Name = "textName4"
        Me.textName4.ReadOnly = True
        Me.textName4.Size = New System.Drawing.Size(160, 20)
        Me.textName4.TabIndex = 19
        Me.textName4.Text = ""
        '
        'textPhone4
        '
        Me.textPhone4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textPhone4.ForeColor = System.Drawing.Color.Black
        Me.textPhone4.Location = New System.Drawing.Point(96, 95)
        Me.textPhone4.Name = "textPhone4"
        Me.textPhone4.ReadOnly = True
        Me.textPhone4.Size = New System.Drawing.Size(88, 20)
        Me.textPhone4.TabIndex = 18
        Me.textPhone4.Text = ""
        '
        'textTime4
        '
        Me.textTime4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textTime4.ForeColor = System.Drawing.Color.Black
        Me.textTime4.Location = New System.Drawing.Point(32, 95)
        Me.textTime4.Name = "textTime4"
        Me.textTime4.ReadOnly = True
        Me.textTime4.Size = New System.Drawing.Size(56, 20)
        Me.textTime4.TabIndex = 17
        Me.textTime4.Text = ""
        '
        'textLine4
        '
        Me.textLine4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.textLine4.ForeColor = System.Drawing.Color.Black
        Me.textLine4.Location = New System.Drawing.Point(0, 95)
        Me.textLine4.Name = "textLine4"
        Me.textLine4.ReadOnly = True
        Me.textLine4.Size = New System.Drawing.Size(24, 20)
        Me.textLine4.TabIndex = 16
        Me.textLine4.Text = ""
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2})
        Me.TabControl1.Location = New System.Drawing.Point(0, 120)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(352, 288)
        Me.TabControl1.TabIndex = 20
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.RichTextBox1})
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(344, 262)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Activity"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(256, 241)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 20)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Clear Window"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 2)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(344, 232)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.WordWrap = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label10, Me.TrackBar1, Me.linkBcolor, Me.toggleBox1, Me.Panel1, Me.labelVT, Me.checkLog, Me.textLog, Me.Label7, Me.toggleBox7, Me.toggleBox4, Me.toggleBox8, Me.toggleBox6, Me.toggleBox5, Me.toggleBox10, Me.toggleBox9, Me.toggleBox3, Me.toggleBox2, Me.toggleBox0, Me.Label5, Me.ComboBox1, Me.linkColor, Me.checkPop})
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(344, 262)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Settings"
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Label10.Location = New System.Drawing.Point(296, 202)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "5 sec"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label10.Visible = False
        '
        'TrackBar1
        '
        Me.TrackBar1.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.TrackBar1.LargeChange = 3
        Me.TrackBar1.Location = New System.Drawing.Point(216, 200)
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(79, 42)
        Me.TrackBar1.TabIndex = 25
        Me.TrackBar1.Value = 5
        Me.TrackBar1.Visible = False
        '
        'linkBcolor
        '
        Me.linkBcolor.BackColor = System.Drawing.SystemColors.Control
        Me.linkBcolor.Location = New System.Drawing.Point(125, 202)
        Me.linkBcolor.Name = "linkBcolor"
        Me.linkBcolor.Size = New System.Drawing.Size(102, 16)
        Me.linkBcolor.TabIndex = 24
        Me.linkBcolor.TabStop = True
        Me.linkBcolor.Text = "Background Color"
        Me.linkBcolor.Visible = False
        '
        'toggleBox1
        '
        Me.toggleBox1.Location = New System.Drawing.Point(200, 121)
        Me.toggleBox1.Name = "toggleBox1"
        Me.toggleBox1.Size = New System.Drawing.Size(128, 16)
        Me.toggleBox1.TabIndex = 3
        Me.toggleBox1.Text = "Leading $ Character"
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.checkSender, Me.checkBroadcast, Me.ComboBox2, Me.textPort, Me.Label8, Me.Label9})
        Me.Panel1.Location = New System.Drawing.Point(2, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(334, 72)
        Me.Panel1.TabIndex = 22
        '
        'checkSender
        '
        Me.checkSender.Location = New System.Drawing.Point(152, 32)
        Me.checkSender.Name = "checkSender"
        Me.checkSender.Size = New System.Drawing.Size(136, 16)
        Me.checkSender.TabIndex = 25
        Me.checkSender.Text = "Show Sender"
        '
        'checkBroadcast
        '
        Me.checkBroadcast.Location = New System.Drawing.Point(95, 52)
        Me.checkBroadcast.Name = "checkBroadcast"
        Me.checkBroadcast.Size = New System.Drawing.Size(186, 16)
        Me.checkBroadcast.TabIndex = 14
        Me.checkBroadcast.Text = "Enable Network Broadcast"
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(96, 5)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(176, 21)
        Me.ComboBox2.TabIndex = 23
        '
        'textPort
        '
        Me.textPort.Location = New System.Drawing.Point(96, 29)
        Me.textPort.Name = "textPort"
        Me.textPort.Size = New System.Drawing.Size(48, 20)
        Me.textPort.TabIndex = 21
        Me.textPort.Text = "6699"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(65, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Port:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(3, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Network Address:"
        '
        'labelVT
        '
        Me.labelVT.Location = New System.Drawing.Point(168, 8)
        Me.labelVT.Name = "labelVT"
        Me.labelVT.Size = New System.Drawing.Size(160, 16)
        Me.labelVT.TabIndex = 20
        Me.labelVT.TabStop = True
        Me.labelVT.Text = "No Unit Detected"
        Me.labelVT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'checkLog
        '
        Me.checkLog.Location = New System.Drawing.Point(224, 242)
        Me.checkLog.Name = "checkLog"
        Me.checkLog.Size = New System.Drawing.Size(104, 16)
        Me.checkLog.TabIndex = 19
        Me.checkLog.Text = "Enable Logging"
        '
        'textLog
        '
        Me.textLog.Location = New System.Drawing.Point(8, 240)
        Me.textLog.Name = "textLog"
        Me.textLog.Size = New System.Drawing.Size(200, 20)
        Me.textLog.TabIndex = 18
        Me.textLog.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Logfile Location"
        '
        'toggleBox7
        '
        Me.toggleBox7.Location = New System.Drawing.Point(200, 169)
        Me.toggleBox7.Name = "toggleBox7"
        Me.toggleBox7.Size = New System.Drawing.Size(144, 16)
        Me.toggleBox7.TabIndex = 13
        Me.toggleBox7.Text = "Inbound Only"
        '
        'toggleBox4
        '
        Me.toggleBox4.Location = New System.Drawing.Point(200, 153)
        Me.toggleBox4.Name = "toggleBox4"
        Me.toggleBox4.Size = New System.Drawing.Size(144, 16)
        Me.toggleBox4.TabIndex = 12
        Me.toggleBox4.Text = "Detail Information"
        '
        'toggleBox8
        '
        Me.toggleBox8.Location = New System.Drawing.Point(200, 137)
        Me.toggleBox8.Name = "toggleBox8"
        Me.toggleBox8.Size = New System.Drawing.Size(144, 16)
        Me.toggleBox8.TabIndex = 11
        Me.toggleBox8.Text = "First Ring Suppression"
        '
        'toggleBox6
        '
        Me.toggleBox6.Location = New System.Drawing.Point(24, 121)
        Me.toggleBox6.Name = "toggleBox6"
        Me.toggleBox6.Size = New System.Drawing.Size(200, 16)
        Me.toggleBox6.TabIndex = 10
        Me.toggleBox6.Text = "Data At End Only"
        '
        'toggleBox5
        '
        Me.toggleBox5.Location = New System.Drawing.Point(8, 105)
        Me.toggleBox5.Name = "toggleBox5"
        Me.toggleBox5.Size = New System.Drawing.Size(176, 16)
        Me.toggleBox5.TabIndex = 9
        Me.toggleBox5.Text = "Send Data At Start and End"
        '
        'toggleBox10
        '
        Me.toggleBox10.Location = New System.Drawing.Point(8, 185)
        Me.toggleBox10.Name = "toggleBox10"
        Me.toggleBox10.Size = New System.Drawing.Size(160, 16)
        Me.toggleBox10.TabIndex = 7
        Me.toggleBox10.Text = "Inbound DTMF Monitoring"
        '
        'toggleBox9
        '
        Me.toggleBox9.Location = New System.Drawing.Point(24, 169)
        Me.toggleBox9.Name = "toggleBox9"
        Me.toggleBox9.Size = New System.Drawing.Size(128, 16)
        Me.toggleBox9.TabIndex = 6
        Me.toggleBox9.Text = "Block (OFF for pass)"
        '
        'toggleBox3
        '
        Me.toggleBox3.Location = New System.Drawing.Point(8, 153)
        Me.toggleBox3.Name = "toggleBox3"
        Me.toggleBox3.Size = New System.Drawing.Size(128, 16)
        Me.toggleBox3.TabIndex = 5
        Me.toggleBox3.Text = "Internal Block / Pass"
        '
        'toggleBox2
        '
        Me.toggleBox2.Location = New System.Drawing.Point(8, 129)
        Me.toggleBox2.Name = "toggleBox2"
        Me.toggleBox2.Size = New System.Drawing.Size(144, 32)
        Me.toggleBox2.TabIndex = 4
        Me.toggleBox2.Text = "Comprehensive Format"
        '
        'toggleBox0
        '
        Me.toggleBox0.Location = New System.Drawing.Point(200, 105)
        Me.toggleBox0.Name = "toggleBox0"
        Me.toggleBox0.Size = New System.Drawing.Size(94, 20)
        Me.toggleBox0.TabIndex = 2
        Me.toggleBox0.Text = "Echo"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 23)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Connect On:"
        '
        'ComboBox1
        '
        Me.ComboBox1.Items.AddRange(New Object() {"Net Client", "COM1", "COM2", "COM3", "COM4"})
        Me.ComboBox1.Location = New System.Drawing.Point(80, 7)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(77, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'linkColor
        '
        Me.linkColor.BackColor = System.Drawing.SystemColors.Control
        Me.linkColor.Location = New System.Drawing.Point(70, 202)
        Me.linkColor.Name = "linkColor"
        Me.linkColor.Size = New System.Drawing.Size(58, 16)
        Me.linkColor.TabIndex = 23
        Me.linkColor.TabStop = True
        Me.linkColor.Text = "Text Color"
        Me.linkColor.Visible = False
        '
        'checkPop
        '
        Me.checkPop.Location = New System.Drawing.Point(8, 201)
        Me.checkPop.Name = "checkPop"
        Me.checkPop.Size = New System.Drawing.Size(144, 16)
        Me.checkPop.TabIndex = 8
        Me.checkPop.Text = "Popups"
        '
        'linkSize
        '
        Me.linkSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkSize.Location = New System.Drawing.Point(256, 1)
        Me.linkSize.Name = "linkSize"
        Me.linkSize.Size = New System.Drawing.Size(88, 13)
        Me.linkSize.TabIndex = 22
        Me.linkSize.TabStop = True
        Me.linkSize.Text = "Compact Mode"
        Me.linkSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'trayIcon
        '
        Me.trayIcon.ContextMenu = Me.iconMenu
        Me.trayIcon.Icon = CType(resources.GetObject("trayIcon.Icon"), System.Drawing.Icon)
        Me.trayIcon.Text = "WhozzCalling Listener"
        Me.trayIcon.Visible = True
        '
        'iconMenu
        '
        Me.iconMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Show"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Exit"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 413)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.textPhone1, Me.textTime3, Me.textPhone3, Me.textLine3, Me.textLine1, Me.textName4, Me.textName2, Me.textTime1, Me.textPhone4, Me.textTime2, Me.textTime4, Me.textLine2, Me.textName1, Me.textLine4, Me.textName3, Me.textPhone2, Me.linkSize, Me.Label4, Me.Label2, Me.Label1, Me.Label3})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "WhozzCalling Listener"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
