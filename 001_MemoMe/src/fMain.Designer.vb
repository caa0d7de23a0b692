<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Dim ToolbarItem10 As Renvaren.Controls.CommonControls.ToolbarItem
        Dim ToolbarItem6 As Renvaren.Controls.CommonControls.ToolbarItem = New Renvaren.Controls.CommonControls.ToolbarItem()
        Dim ToolbarItem7 As Renvaren.Controls.CommonControls.ToolbarItem = New Renvaren.Controls.CommonControls.ToolbarItem()
        Dim ToolbarItem8 As Renvaren.Controls.CommonControls.ToolbarItem = New Renvaren.Controls.CommonControls.ToolbarItem()
        Dim ToolbarItem9 As Renvaren.Controls.CommonControls.ToolbarItem = New Renvaren.Controls.CommonControls.ToolbarItem()
        ToolbarItem10 = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.ToolbarControl1 = New Renvaren.Controls.CommonControls.ToolbarControl()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.panelToolbar = New System.Windows.Forms.Panel()
        Me.TimerAutoPilot = New System.Windows.Forms.Timer()
        Me.TimerPLAY = New System.Windows.Forms.Timer()
        Me.TimerRECORD = New System.Windows.Forms.Timer()
        Me.imgStop = New System.Windows.Forms.PictureBox()
        Me.imgSaver = New System.Windows.Forms.PictureBox()
        Me.panelSplash = New System.Windows.Forms.Panel()
        Me.lblINFO = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.panelHome = New System.Windows.Forms.Panel()
        Me.lblHTime = New System.Windows.Forms.Label()
        Me.btnSendMEMO = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.btnAPPEXIT = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.btnRECORD = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.btnPLAY = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.lblProgName1 = New System.Windows.Forms.Label()
        Me.imgSandClock = New System.Windows.Forms.PictureBox()
        Me.panelAutoPilot = New System.Windows.Forms.Panel()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.imgAutoPilot = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.imgBIGSandClock = New System.Windows.Forms.PictureBox()
        Me.imgBigStop = New System.Windows.Forms.PictureBox()
        Me.panelConfig = New System.Windows.Forms.Panel()
        Me.chkSubjectLine = New System.Windows.Forms.CheckBox()
        Me.chkMinimize = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbHow2Send = New System.Windows.Forms.ComboBox()
        Me.btnOK = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.btnKB = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.chkSoundCompress = New System.Windows.Forms.CheckBox()
        Me.chkAutoPilot = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbRecordTime = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ChkSoundFX = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.panelAbout = New System.Windows.Forms.Panel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.panelInfo = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btnPauseRec = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.ibRec = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.ibPause = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.imgOriginal = New System.Windows.Forms.PictureBox()
        Me.chkPauseResume = New System.Windows.Forms.CheckBox()
        Me.panelToolbar.SuspendLayout()
        Me.panelSplash.SuspendLayout()
        Me.panelHome.SuspendLayout()
        CType(Me.btnSendMEMO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAPPEXIT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRECORD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnPLAY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelAutoPilot.SuspendLayout()
        Me.panelConfig.SuspendLayout()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnKB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelAbout.SuspendLayout()
        Me.panelInfo.SuspendLayout()
        CType(Me.btnPauseRec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ibRec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ibPause, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolbarControl1
        '
        Me.ToolbarControl1.BackColor = System.Drawing.Color.Transparent
        Me.ToolbarControl1.BackgroundImage = CType(resources.GetObject("ToolbarControl1.BackgroundImage"), System.Drawing.Bitmap)
        Me.ToolbarControl1.BmpArrowNext = CType(resources.GetObject("ToolbarControl1.BmpArrowNext"), System.Drawing.Bitmap)
        Me.ToolbarControl1.BmpArrowPrevious = CType(resources.GetObject("ToolbarControl1.BmpArrowPrevious"), System.Drawing.Bitmap)
        Me.ToolbarControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolbarControl1.ForeColor = System.Drawing.Color.Transparent
        ToolbarItem6.BackColor = System.Drawing.Color.Transparent
        ToolbarItem6.CustomSize = New System.Drawing.Size(0, 0)
        ToolbarItem6.FocusedColor = System.Drawing.Color.Transparent
        ToolbarItem6.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        ToolbarItem6.ForeColor = System.Drawing.Color.DarkRed
        ToolbarItem6.ImageDefault = CType(resources.GetObject("ToolbarItem6.ImageDefault"), System.Drawing.Bitmap)
        ToolbarItem6.ImagePressed = CType(resources.GetObject("ToolbarItem6.ImagePressed"), System.Drawing.Bitmap)
        ToolbarItem6.Name = "Home"
        ToolbarItem6.TextAlignment = Renvaren.Controls.CommonControls.Alignment.TopCenter
        ToolbarItem7.BackColor = System.Drawing.Color.Transparent
        ToolbarItem7.CustomSize = New System.Drawing.Size(0, 0)
        ToolbarItem7.FocusedColor = System.Drawing.Color.Transparent
        ToolbarItem7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        ToolbarItem7.ForeColor = System.Drawing.Color.DarkRed
        ToolbarItem7.ImageDefault = CType(resources.GetObject("ToolbarItem7.ImageDefault"), System.Drawing.Bitmap)
        ToolbarItem7.ImagePressed = CType(resources.GetObject("ToolbarItem7.ImagePressed"), System.Drawing.Bitmap)
        ToolbarItem7.Name = "AutoPilot"
        ToolbarItem7.TextAlignment = Renvaren.Controls.CommonControls.Alignment.TopCenter
        ToolbarItem8.BackColor = System.Drawing.Color.Transparent
        ToolbarItem8.CustomSize = New System.Drawing.Size(0, 0)
        ToolbarItem8.FocusedColor = System.Drawing.Color.Transparent
        ToolbarItem8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        ToolbarItem8.ForeColor = System.Drawing.Color.DarkRed
        ToolbarItem8.ImageDefault = CType(resources.GetObject("ToolbarItem8.ImageDefault"), System.Drawing.Bitmap)
        ToolbarItem8.ImagePressed = CType(resources.GetObject("ToolbarItem8.ImagePressed"), System.Drawing.Bitmap)
        ToolbarItem8.Name = "Config"
        ToolbarItem8.TextAlignment = Renvaren.Controls.CommonControls.Alignment.TopCenter
        ToolbarItem9.BackColor = System.Drawing.Color.Transparent
        ToolbarItem9.CustomSize = New System.Drawing.Size(0, 0)
        ToolbarItem9.FocusedColor = System.Drawing.Color.Transparent
        ToolbarItem9.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        ToolbarItem9.ForeColor = System.Drawing.Color.DarkRed
        ToolbarItem9.ImageDefault = CType(resources.GetObject("ToolbarItem9.ImageDefault"), System.Drawing.Bitmap)
        ToolbarItem9.ImagePressed = CType(resources.GetObject("ToolbarItem9.ImagePressed"), System.Drawing.Bitmap)
        ToolbarItem9.Name = "About"
        ToolbarItem9.TextAlignment = Renvaren.Controls.CommonControls.Alignment.TopCenter
        ToolbarItem10.BackColor = System.Drawing.Color.Transparent
        ToolbarItem10.CustomSize = New System.Drawing.Size(0, 0)
        ToolbarItem10.FocusedColor = System.Drawing.Color.Transparent
        ToolbarItem10.ForeColor = System.Drawing.Color.DarkRed
        ToolbarItem10.ImageDefault = CType(resources.GetObject("ToolbarItem10.ImageDefault"), System.Drawing.Bitmap)
        ToolbarItem10.ImagePressed = CType(resources.GetObject("ToolbarItem10.ImagePressed"), System.Drawing.Bitmap)
        ToolbarItem10.Name = "Info"
        Me.ToolbarControl1.Items.Add(ToolbarItem6)
        Me.ToolbarControl1.Items.Add(ToolbarItem7)
        Me.ToolbarControl1.Items.Add(ToolbarItem8)
        Me.ToolbarControl1.Items.Add(ToolbarItem9)
        Me.ToolbarControl1.Items.Add(ToolbarItem10)
        Me.ToolbarControl1.ItemsAlignment = Renvaren.Controls.CommonControls.Alignment.BottomLeft
        Me.ToolbarControl1.Location = New System.Drawing.Point(0, 3)
        Me.ToolbarControl1.Name = "ToolbarControl1"
        Me.ToolbarControl1.SelectedIndex = -1
        Me.ToolbarControl1.Size = New System.Drawing.Size(240, 40)
        Me.ToolbarControl1.StretchBackgroundImage = True
        Me.ToolbarControl1.TabIndex = 16
        '
        'panelToolbar
        '
        Me.panelToolbar.BackColor = System.Drawing.Color.DarkRed
        Me.panelToolbar.Controls.Add(Me.ToolbarControl1)
        Me.panelToolbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelToolbar.Location = New System.Drawing.Point(0, 277)
        Me.panelToolbar.Name = "panelToolbar"
        Me.panelToolbar.Size = New System.Drawing.Size(240, 43)
        '
        'TimerAutoPilot
        '
        Me.TimerAutoPilot.Interval = 1000
        '
        'TimerPLAY
        '
        Me.TimerPLAY.Interval = 1000
        '
        'TimerRECORD
        '
        Me.TimerRECORD.Interval = 1000
        '
        'imgStop
        '
        Me.imgStop.Image = CType(resources.GetObject("imgStop.Image"), System.Drawing.Image)
        Me.imgStop.Location = New System.Drawing.Point(-78, 42)
        Me.imgStop.Name = "imgStop"
        Me.imgStop.Size = New System.Drawing.Size(106, 35)
        Me.imgStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgStop.Visible = False
        '
        'imgSaver
        '
        Me.imgSaver.Image = CType(resources.GetObject("imgSaver.Image"), System.Drawing.Image)
        Me.imgSaver.Location = New System.Drawing.Point(-78, 0)
        Me.imgSaver.Name = "imgSaver"
        Me.imgSaver.Size = New System.Drawing.Size(106, 29)
        Me.imgSaver.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSaver.Visible = False
        '
        'panelSplash
        '
        Me.panelSplash.Controls.Add(Me.lblINFO)
        Me.panelSplash.Controls.Add(Me.PictureBox3)
        Me.panelSplash.Controls.Add(Me.Label11)
        Me.panelSplash.Location = New System.Drawing.Point(131, 3)
        Me.panelSplash.Name = "panelSplash"
        Me.panelSplash.Size = New System.Drawing.Size(104, 26)
        '
        'lblINFO
        '
        Me.lblINFO.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Bold)
        Me.lblINFO.ForeColor = System.Drawing.Color.DarkRed
        Me.lblINFO.Location = New System.Drawing.Point(9, 216)
        Me.lblINFO.Name = "lblINFO"
        Me.lblINFO.Size = New System.Drawing.Size(222, 50)
        Me.lblINFO.Text = "Loading"
        Me.lblINFO.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(26, 21)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(188, 115)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label11.Location = New System.Drawing.Point(26, 151)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(188, 41)
        Me.Label11.Text = "MemoMe"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panelHome
        '
        Me.panelHome.Controls.Add(Me.lblHTime)
        Me.panelHome.Controls.Add(Me.btnSendMEMO)
        Me.panelHome.Controls.Add(Me.btnAPPEXIT)
        Me.panelHome.Controls.Add(Me.btnRECORD)
        Me.panelHome.Controls.Add(Me.btnPLAY)
        Me.panelHome.Controls.Add(Me.lblProgName1)
        Me.panelHome.Controls.Add(Me.imgSandClock)
        Me.panelHome.Location = New System.Drawing.Point(131, 35)
        Me.panelHome.Name = "panelHome"
        Me.panelHome.Size = New System.Drawing.Size(104, 42)
        '
        'lblHTime
        '
        Me.lblHTime.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblHTime.Location = New System.Drawing.Point(7, 257)
        Me.lblHTime.Name = "lblHTime"
        Me.lblHTime.Size = New System.Drawing.Size(38, 14)
        Me.lblHTime.Text = "0"
        Me.lblHTime.Visible = False
        '
        'btnSendMEMO
        '
        Me.btnSendMEMO.BackColor = System.Drawing.Color.Transparent
        Me.btnSendMEMO.BorderColor = System.Drawing.Color.DarkGray
        Me.btnSendMEMO.BorderEnabled = True
        Me.btnSendMEMO.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnSendMEMO.Checked = False
        Me.btnSendMEMO.FocusedBackColor = System.Drawing.Color.White
        Me.btnSendMEMO.FocusedColor = System.Drawing.Color.Black
        Me.btnSendMEMO.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnSendMEMO.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnSendMEMO.ImageDefault = CType(resources.GetObject("btnSendMEMO.ImageDefault"), System.Drawing.Image)
        Me.btnSendMEMO.Location = New System.Drawing.Point(131, 148)
        Me.btnSendMEMO.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnSendMEMO.Name = "btnSendMEMO"
        Me.btnSendMEMO.PressedBackColor = System.Drawing.Color.Gold
        Me.btnSendMEMO.PressedBorderColor = System.Drawing.Color.DarkRed
        Me.btnSendMEMO.Size = New System.Drawing.Size(100, 100)
        Me.btnSendMEMO.StretchImage = True
        Me.btnSendMEMO.TabIndex = 26
        Me.btnSendMEMO.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnSendMEMO.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'btnAPPEXIT
        '
        Me.btnAPPEXIT.BackColor = System.Drawing.Color.Transparent
        Me.btnAPPEXIT.BorderColor = System.Drawing.Color.DarkGray
        Me.btnAPPEXIT.BorderEnabled = True
        Me.btnAPPEXIT.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnAPPEXIT.Checked = False
        Me.btnAPPEXIT.FocusedBackColor = System.Drawing.Color.White
        Me.btnAPPEXIT.FocusedColor = System.Drawing.Color.Black
        Me.btnAPPEXIT.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnAPPEXIT.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnAPPEXIT.ImageDefault = CType(resources.GetObject("btnAPPEXIT.ImageDefault"), System.Drawing.Image)
        Me.btnAPPEXIT.Location = New System.Drawing.Point(10, 148)
        Me.btnAPPEXIT.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnAPPEXIT.Name = "btnAPPEXIT"
        Me.btnAPPEXIT.PressedBackColor = System.Drawing.Color.Gold
        Me.btnAPPEXIT.PressedBorderColor = System.Drawing.Color.DarkRed
        Me.btnAPPEXIT.Size = New System.Drawing.Size(100, 100)
        Me.btnAPPEXIT.StretchImage = True
        Me.btnAPPEXIT.TabIndex = 21
        Me.btnAPPEXIT.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnAPPEXIT.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'btnRECORD
        '
        Me.btnRECORD.BackColor = System.Drawing.Color.Transparent
        Me.btnRECORD.BorderColor = System.Drawing.Color.DarkGray
        Me.btnRECORD.BorderEnabled = True
        Me.btnRECORD.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnRECORD.Checked = False
        Me.btnRECORD.FocusedBackColor = System.Drawing.Color.White
        Me.btnRECORD.FocusedColor = System.Drawing.Color.Black
        Me.btnRECORD.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnRECORD.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnRECORD.ImageDefault = CType(resources.GetObject("btnRECORD.ImageDefault"), System.Drawing.Image)
        Me.btnRECORD.Location = New System.Drawing.Point(131, 39)
        Me.btnRECORD.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnRECORD.Name = "btnRECORD"
        Me.btnRECORD.PressedBackColor = System.Drawing.Color.Gold
        Me.btnRECORD.PressedBorderColor = System.Drawing.Color.DarkRed
        Me.btnRECORD.Size = New System.Drawing.Size(100, 100)
        Me.btnRECORD.StretchImage = True
        Me.btnRECORD.TabIndex = 15
        Me.btnRECORD.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnRECORD.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'btnPLAY
        '
        Me.btnPLAY.BackColor = System.Drawing.Color.Transparent
        Me.btnPLAY.BorderColor = System.Drawing.Color.DarkGray
        Me.btnPLAY.BorderEnabled = True
        Me.btnPLAY.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnPLAY.Checked = False
        Me.btnPLAY.FocusedBackColor = System.Drawing.Color.White
        Me.btnPLAY.FocusedColor = System.Drawing.Color.Black
        Me.btnPLAY.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnPLAY.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnPLAY.ImageDefault = CType(resources.GetObject("btnPLAY.ImageDefault"), System.Drawing.Image)
        Me.btnPLAY.Location = New System.Drawing.Point(10, 39)
        Me.btnPLAY.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnPLAY.Name = "btnPLAY"
        Me.btnPLAY.PressedBackColor = System.Drawing.Color.Gold
        Me.btnPLAY.PressedBorderColor = System.Drawing.Color.DarkRed
        Me.btnPLAY.Size = New System.Drawing.Size(100, 100)
        Me.btnPLAY.StretchImage = True
        Me.btnPLAY.TabIndex = 7
        Me.btnPLAY.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnPLAY.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'lblProgName1
        '
        Me.lblProgName1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgName1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblProgName1.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblProgName1.Location = New System.Drawing.Point(0, 0)
        Me.lblProgName1.Name = "lblProgName1"
        Me.lblProgName1.Size = New System.Drawing.Size(104, 30)
        Me.lblProgName1.Text = "MemoMe"
        Me.lblProgName1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'imgSandClock
        '
        Me.imgSandClock.BackColor = System.Drawing.Color.Gold
        Me.imgSandClock.Image = CType(resources.GetObject("imgSandClock.Image"), System.Drawing.Image)
        Me.imgSandClock.Location = New System.Drawing.Point(20, 45)
        Me.imgSandClock.Name = "imgSandClock"
        Me.imgSandClock.Size = New System.Drawing.Size(200, 200)
        Me.imgSandClock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSandClock.Visible = False
        '
        'panelAutoPilot
        '
        Me.panelAutoPilot.Controls.Add(Me.ibPause)
        Me.panelAutoPilot.Controls.Add(Me.ibRec)
        Me.panelAutoPilot.Controls.Add(Me.btnPauseRec)
        Me.panelAutoPilot.Controls.Add(Me.lblTime)
        Me.panelAutoPilot.Controls.Add(Me.imgAutoPilot)
        Me.panelAutoPilot.Controls.Add(Me.Label9)
        Me.panelAutoPilot.Controls.Add(Me.imgBIGSandClock)
        Me.panelAutoPilot.Controls.Add(Me.imgBigStop)
        Me.panelAutoPilot.Controls.Add(Me.imgOriginal)
        Me.panelAutoPilot.Location = New System.Drawing.Point(131, 92)
        Me.panelAutoPilot.Name = "panelAutoPilot"
        Me.panelAutoPilot.Size = New System.Drawing.Size(104, 59)
        '
        'lblTime
        '
        Me.lblTime.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblTime.Location = New System.Drawing.Point(6, 242)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(89, 27)
        Me.lblTime.Text = "0"
        Me.lblTime.Visible = False
        '
        'imgAutoPilot
        '
        Me.imgAutoPilot.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.imgAutoPilot.BackColor = System.Drawing.Color.Gold
        Me.imgAutoPilot.Image = CType(resources.GetObject("imgAutoPilot.Image"), System.Drawing.Image)
        Me.imgAutoPilot.Location = New System.Drawing.Point(-23, -67)
        Me.imgAutoPilot.Name = "imgAutoPilot"
        Me.imgAutoPilot.Size = New System.Drawing.Size(150, 150)
        Me.imgAutoPilot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label9.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 30)
        Me.Label9.Text = "AutoPilot"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'imgBIGSandClock
        '
        Me.imgBIGSandClock.Image = CType(resources.GetObject("imgBIGSandClock.Image"), System.Drawing.Image)
        Me.imgBIGSandClock.Location = New System.Drawing.Point(0, 139)
        Me.imgBIGSandClock.Name = "imgBIGSandClock"
        Me.imgBIGSandClock.Size = New System.Drawing.Size(63, 49)
        Me.imgBIGSandClock.Visible = False
        '
        'imgBigStop
        '
        Me.imgBigStop.Image = CType(resources.GetObject("imgBigStop.Image"), System.Drawing.Image)
        Me.imgBigStop.Location = New System.Drawing.Point(174, 139)
        Me.imgBigStop.Name = "imgBigStop"
        Me.imgBigStop.Size = New System.Drawing.Size(63, 49)
        Me.imgBigStop.Visible = False
        '
        'panelConfig
        '
        Me.panelConfig.Controls.Add(Me.chkPauseResume)
        Me.panelConfig.Controls.Add(Me.chkSubjectLine)
        Me.panelConfig.Controls.Add(Me.chkMinimize)
        Me.panelConfig.Controls.Add(Me.Label12)
        Me.panelConfig.Controls.Add(Me.cmbHow2Send)
        Me.panelConfig.Controls.Add(Me.btnOK)
        Me.panelConfig.Controls.Add(Me.btnKB)
        Me.panelConfig.Controls.Add(Me.chkSoundCompress)
        Me.panelConfig.Controls.Add(Me.chkAutoPilot)
        Me.panelConfig.Controls.Add(Me.Label5)
        Me.panelConfig.Controls.Add(Me.cmbRecordTime)
        Me.panelConfig.Controls.Add(Me.Label7)
        Me.panelConfig.Controls.Add(Me.ChkSoundFX)
        Me.panelConfig.Controls.Add(Me.Label6)
        Me.panelConfig.Controls.Add(Me.cmbLanguage)
        Me.panelConfig.Controls.Add(Me.txtEmail)
        Me.panelConfig.Controls.Add(Me.Label8)
        Me.panelConfig.Location = New System.Drawing.Point(131, 167)
        Me.panelConfig.Name = "panelConfig"
        Me.panelConfig.Size = New System.Drawing.Size(104, 59)
        '
        'chkSubjectLine
        '
        Me.chkSubjectLine.Location = New System.Drawing.Point(14, 232)
        Me.chkSubjectLine.Name = "chkSubjectLine"
        Me.chkSubjectLine.Size = New System.Drawing.Size(148, 17)
        Me.chkSubjectLine.TabIndex = 118
        Me.chkSubjectLine.Text = "Own Subject Line"
        '
        'chkMinimize
        '
        Me.chkMinimize.Location = New System.Drawing.Point(14, 210)
        Me.chkMinimize.Name = "chkMinimize"
        Me.chkMinimize.Size = New System.Drawing.Size(148, 17)
        Me.chkMinimize.TabIndex = 117
        Me.chkMinimize.Text = "Minimize! don't close"
        '
        'Label12
        '
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label12.Location = New System.Drawing.Point(0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 30)
        Me.Label12.Text = "Configuration"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmbHow2Send
        '
        Me.cmbHow2Send.BackColor = System.Drawing.Color.White
        Me.cmbHow2Send.Location = New System.Drawing.Point(88, 41)
        Me.cmbHow2Send.Name = "cmbHow2Send"
        Me.cmbHow2Send.Size = New System.Drawing.Size(135, 22)
        Me.cmbHow2Send.TabIndex = 104
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.BorderColor = System.Drawing.Color.DarkGray
        Me.btnOK.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnOK.Checked = False
        Me.btnOK.FocusedColor = System.Drawing.Color.Black
        Me.btnOK.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnOK.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnOK.ImageDefault = CType(resources.GetObject("btnOK.ImageDefault"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(182, 221)
        Me.btnOK.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PressedBackColor = System.Drawing.Color.Gold
        Me.btnOK.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.btnOK.Size = New System.Drawing.Size(50, 50)
        Me.btnOK.StretchImage = True
        Me.btnOK.TabIndex = 112
        Me.btnOK.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnOK.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'btnKB
        '
        Me.btnKB.BackColor = System.Drawing.Color.Transparent
        Me.btnKB.BorderColor = System.Drawing.Color.DarkGray
        Me.btnKB.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnKB.Checked = False
        Me.btnKB.FocusedColor = System.Drawing.Color.Black
        Me.btnKB.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnKB.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnKB.ImageDefault = CType(resources.GetObject("btnKB.ImageDefault"), System.Drawing.Image)
        Me.btnKB.Location = New System.Drawing.Point(182, 153)
        Me.btnKB.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnKB.Name = "btnKB"
        Me.btnKB.PressedBackColor = System.Drawing.Color.Gold
        Me.btnKB.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.btnKB.Size = New System.Drawing.Size(50, 50)
        Me.btnKB.StretchImage = True
        Me.btnKB.TabIndex = 111
        Me.btnKB.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnKB.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'chkSoundCompress
        '
        Me.chkSoundCompress.Location = New System.Drawing.Point(14, 188)
        Me.chkSoundCompress.Name = "chkSoundCompress"
        Me.chkSoundCompress.Size = New System.Drawing.Size(148, 17)
        Me.chkSoundCompress.TabIndex = 106
        Me.chkSoundCompress.Text = "Sound Compression"
        '
        'chkAutoPilot
        '
        Me.chkAutoPilot.Location = New System.Drawing.Point(14, 166)
        Me.chkAutoPilot.Name = "chkAutoPilot"
        Me.chkAutoPilot.Size = New System.Drawing.Size(113, 17)
        Me.chkAutoPilot.TabIndex = 105
        Me.chkAutoPilot.Text = "Auto Pilot"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(17, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 18)
        Me.Label5.Text = "Send using"
        '
        'cmbRecordTime
        '
        Me.cmbRecordTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbRecordTime.Items.Add("30")
        Me.cmbRecordTime.Items.Add("60")
        Me.cmbRecordTime.Items.Add("90")
        Me.cmbRecordTime.Items.Add("120")
        Me.cmbRecordTime.Items.Add("180")
        Me.cmbRecordTime.Items.Add("240")
        Me.cmbRecordTime.Items.Add("300")
        Me.cmbRecordTime.Items.Add("360")
        Me.cmbRecordTime.Location = New System.Drawing.Point(151, 119)
        Me.cmbRecordTime.Name = "cmbRecordTime"
        Me.cmbRecordTime.Size = New System.Drawing.Size(72, 22)
        Me.cmbRecordTime.TabIndex = 103
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(17, 119)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(121, 18)
        Me.Label7.Text = "Max RecTime (Secs)"
        '
        'ChkSoundFX
        '
        Me.ChkSoundFX.Location = New System.Drawing.Point(14, 145)
        Me.ChkSoundFX.Name = "ChkSoundFX"
        Me.ChkSoundFX.Size = New System.Drawing.Size(113, 17)
        Me.ChkSoundFX.TabIndex = 102
        Me.ChkSoundFX.Text = "Sound Effects"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(17, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 18)
        Me.Label6.Text = "Language"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.BackColor = System.Drawing.Color.White
        Me.cmbLanguage.Items.Add("English")
        Me.cmbLanguage.Items.Add("Hebrew")
        Me.cmbLanguage.Location = New System.Drawing.Point(88, 92)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(135, 22)
        Me.cmbLanguage.TabIndex = 101
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.White
        Me.txtEmail.Location = New System.Drawing.Point(88, 67)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(135, 21)
        Me.txtEmail.TabIndex = 100
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(17, 67)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 18)
        Me.Label8.Text = "My Email"
        '
        'panelAbout
        '
        Me.panelAbout.Controls.Add(Me.Label15)
        Me.panelAbout.Controls.Add(Me.lblVersion)
        Me.panelAbout.Controls.Add(Me.PictureBox2)
        Me.panelAbout.Controls.Add(Me.Label10)
        Me.panelAbout.Controls.Add(Me.Label13)
        Me.panelAbout.Controls.Add(Me.Label14)
        Me.panelAbout.Location = New System.Drawing.Point(3, 95)
        Me.panelAbout.Name = "panelAbout"
        Me.panelAbout.Size = New System.Drawing.Size(90, 68)
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblVersion.Location = New System.Drawing.Point(85, 239)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(70, 14)
        Me.lblVersion.Text = "0.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(39, 54)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(163, 102)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label10.Location = New System.Drawing.Point(49, 211)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(142, 21)
        Me.Label10.Text = "www.telnera.co.il"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label13.Location = New System.Drawing.Point(33, 190)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(174, 21)
        Me.Label13.Text = "TELNERA"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label14.Location = New System.Drawing.Point(49, 169)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(142, 21)
        Me.Label14.Text = "Powered by"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label15
        '
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 30.0!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(90, 46)
        Me.Label15.Text = "MemoMe"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'panelInfo
        '
        Me.panelInfo.Controls.Add(Me.Label16)
        Me.panelInfo.Controls.Add(Me.TextBox2)
        Me.panelInfo.Controls.Add(Me.Label17)
        Me.panelInfo.Controls.Add(Me.Label18)
        Me.panelInfo.Controls.Add(Me.TextBox1)
        Me.panelInfo.Location = New System.Drawing.Point(3, 187)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(122, 74)
        '
        'Label16
        '
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 30.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label16.Location = New System.Drawing.Point(0, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(122, 46)
        Me.Label16.Text = "MemoMe"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox2.ForeColor = System.Drawing.Color.Black
        Me.TextBox2.Location = New System.Drawing.Point(8, 180)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(224, 85)
        Me.TextBox2.TabIndex = 11
        Me.TextBox2.Text = resources.GetString("TextBox2.Text")
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.Teal
        Me.Label17.Location = New System.Drawing.Point(8, 162)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(122, 16)
        Me.Label17.Text = "About TELNERA"
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label18.ForeColor = System.Drawing.Color.Teal
        Me.Label18.Location = New System.Drawing.Point(8, 51)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(122, 16)
        Me.Label18.Text = "About MemoMe"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox1.ForeColor = System.Drawing.Color.Black
        Me.TextBox1.Location = New System.Drawing.Point(8, 70)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(224, 85)
        Me.TextBox1.TabIndex = 6
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        '
        'btnPauseRec
        '
        Me.btnPauseRec.BackColor = System.Drawing.Color.Transparent
        Me.btnPauseRec.BorderColor = System.Drawing.Color.DarkGray
        Me.btnPauseRec.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.btnPauseRec.Checked = False
        Me.btnPauseRec.FocusedColor = System.Drawing.Color.Black
        Me.btnPauseRec.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnPauseRec.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.btnPauseRec.ImageDefault = CType(resources.GetObject("btnPauseRec.ImageDefault"), System.Drawing.Image)
        Me.btnPauseRec.Location = New System.Drawing.Point(160, 198)
        Me.btnPauseRec.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnPauseRec.Name = "btnPauseRec"
        Me.btnPauseRec.PressedBackColor = System.Drawing.Color.Gold
        Me.btnPauseRec.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.btnPauseRec.Size = New System.Drawing.Size(75, 75)
        Me.btnPauseRec.StretchImage = True
        Me.btnPauseRec.TabIndex = 17
        Me.btnPauseRec.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnPauseRec.Visible = False
        Me.btnPauseRec.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'ibRec
        '
        Me.ibRec.BackColor = System.Drawing.Color.Transparent
        Me.ibRec.BorderColor = System.Drawing.Color.DarkGray
        Me.ibRec.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.ibRec.Checked = False
        Me.ibRec.FocusedColor = System.Drawing.Color.Black
        Me.ibRec.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.ibRec.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.ibRec.ImageDefault = CType(resources.GetObject("ibRec.ImageDefault"), System.Drawing.Image)
        Me.ibRec.Location = New System.Drawing.Point(70, 198)
        Me.ibRec.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.ibRec.Name = "ibRec"
        Me.ibRec.PressedBackColor = System.Drawing.Color.Gold
        Me.ibRec.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.ibRec.Size = New System.Drawing.Size(25, 25)
        Me.ibRec.StretchImage = True
        Me.ibRec.TabIndex = 18
        Me.ibRec.TextLocation = New System.Drawing.Point(-1, -1)
        Me.ibRec.Visible = False
        Me.ibRec.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'ibPause
        '
        Me.ibPause.BackColor = System.Drawing.Color.Transparent
        Me.ibPause.BorderColor = System.Drawing.Color.DarkGray
        Me.ibPause.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.ibPause.Checked = False
        Me.ibPause.FocusedColor = System.Drawing.Color.Black
        Me.ibPause.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.ibPause.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.TopToBottom)
        Me.ibPause.ImageDefault = CType(resources.GetObject("ibPause.ImageDefault"), System.Drawing.Image)
        Me.ibPause.Location = New System.Drawing.Point(39, 198)
        Me.ibPause.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.ibPause.Name = "ibPause"
        Me.ibPause.PressedBackColor = System.Drawing.Color.Gold
        Me.ibPause.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.ibPause.Size = New System.Drawing.Size(25, 25)
        Me.ibPause.StretchImage = True
        Me.ibPause.TabIndex = 19
        Me.ibPause.TextLocation = New System.Drawing.Point(-1, -1)
        Me.ibPause.Visible = False
        Me.ibPause.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'imgOriginal
        '
        Me.imgOriginal.Image = CType(resources.GetObject("imgOriginal.Image"), System.Drawing.Image)
        Me.imgOriginal.Location = New System.Drawing.Point(172, 74)
        Me.imgOriginal.Name = "imgOriginal"
        Me.imgOriginal.Size = New System.Drawing.Size(63, 49)
        Me.imgOriginal.Visible = False
        '
        'chkPauseResume
        '
        Me.chkPauseResume.Location = New System.Drawing.Point(14, 252)
        Me.chkPauseResume.Name = "chkPauseResume"
        Me.chkPauseResume.Size = New System.Drawing.Size(164, 17)
        Me.chkPauseResume.TabIndex = 124
        Me.chkPauseResume.Text = "AutoPilot Pause/Resume"
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelConfig)
        Me.Controls.Add(Me.panelAutoPilot)
        Me.Controls.Add(Me.panelHome)
        Me.Controls.Add(Me.panelInfo)
        Me.Controls.Add(Me.panelAbout)
        Me.Controls.Add(Me.panelSplash)
        Me.Controls.Add(Me.panelToolbar)
        Me.Controls.Add(Me.imgSaver)
        Me.Controls.Add(Me.imgStop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fMain"
        Me.Text = "MemoMe"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelToolbar.ResumeLayout(False)
        Me.panelSplash.ResumeLayout(False)
        Me.panelHome.ResumeLayout(False)
        CType(Me.btnSendMEMO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAPPEXIT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRECORD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnPLAY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelAutoPilot.ResumeLayout(False)
        Me.panelConfig.ResumeLayout(False)
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnKB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelAbout.ResumeLayout(False)
        Me.panelInfo.ResumeLayout(False)
        CType(Me.btnPauseRec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ibRec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ibPause, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarControl1 As Renvaren.Controls.CommonControls.ToolbarControl
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents panelToolbar As System.Windows.Forms.Panel
    Friend WithEvents TimerAutoPilot As System.Windows.Forms.Timer
    Friend WithEvents TimerPLAY As System.Windows.Forms.Timer
    Friend WithEvents TimerRECORD As System.Windows.Forms.Timer
    Friend WithEvents imgStop As System.Windows.Forms.PictureBox
    Friend WithEvents imgSaver As System.Windows.Forms.PictureBox
    Friend WithEvents panelSplash As System.Windows.Forms.Panel
    Friend WithEvents lblINFO As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents panelHome As System.Windows.Forms.Panel
    Friend WithEvents lblHTime As System.Windows.Forms.Label
    Friend WithEvents btnSendMEMO As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnAPPEXIT As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnRECORD As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnPLAY As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents lblProgName1 As System.Windows.Forms.Label
    Friend WithEvents imgSandClock As System.Windows.Forms.PictureBox
    Friend WithEvents panelAutoPilot As System.Windows.Forms.Panel
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents imgAutoPilot As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents imgBIGSandClock As System.Windows.Forms.PictureBox
    Friend WithEvents imgBigStop As System.Windows.Forms.PictureBox
    Friend WithEvents panelConfig As System.Windows.Forms.Panel
    Friend WithEvents chkSubjectLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinimize As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbHow2Send As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnKB As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents chkSoundCompress As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoPilot As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbRecordTime As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ChkSoundFX As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents panelAbout As System.Windows.Forms.Panel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents panelInfo As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnPauseRec As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents ibPause As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents ibRec As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents imgOriginal As System.Windows.Forms.PictureBox
    Friend WithEvents chkPauseResume As System.Windows.Forms.CheckBox

End Class
