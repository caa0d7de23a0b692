<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfirm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfirm))
        Me.lblMSG = New System.Windows.Forms.Label()
        Me.lblProgName1 = New System.Windows.Forms.Label()
        Me.btnOK = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.btnCANCEL = New Renvaren.Controls.OutlookControls.ImageButton()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCANCEL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMSG
        '
        Me.lblMSG.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMSG.ForeColor = System.Drawing.Color.Teal
        Me.lblMSG.Location = New System.Drawing.Point(18, 41)
        Me.lblMSG.Name = "lblMSG"
        Me.lblMSG.Size = New System.Drawing.Size(204, 110)
        Me.lblMSG.Text = ""
        Me.lblMSG.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblProgName1
        '
        Me.lblProgName1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgName1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblProgName1.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblProgName1.Location = New System.Drawing.Point(0, 0)
        Me.lblProgName1.Name = "lblProgName1"
        Me.lblProgName1.Size = New System.Drawing.Size(240, 32)
        Me.lblProgName1.Text = "MemoMe"
        Me.lblProgName1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.BorderColor = System.Drawing.Color.DarkGray
        Me.btnOK.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.ImageAndText
        Me.btnOK.Checked = False
        Me.btnOK.FocusedColor = System.Drawing.Color.Black
        Me.btnOK.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.Vertical)
        Me.btnOK.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.Vertical)
        Me.btnOK.ImageDefault = CType(resources.GetObject("btnOK.ImageDefault"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(162, 161)
        Me.btnOK.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PressedBackColor = System.Drawing.Color.Gold
        Me.btnOK.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.btnOK.Size = New System.Drawing.Size(75, 75)
        Me.btnOK.StretchImage = True
        Me.btnOK.TabIndex = 4
        Me.btnOK.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnOK.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'btnCANCEL
        '
        Me.btnCANCEL.BackColor = System.Drawing.Color.Transparent
        Me.btnCANCEL.BorderColor = System.Drawing.Color.DarkGray
        Me.btnCANCEL.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.ImageAndText
        Me.btnCANCEL.Checked = False
        Me.btnCANCEL.FocusedColor = System.Drawing.Color.Black
        Me.btnCANCEL.GradientColors = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.LightGray, System.Drawing.Color.Black, Renvaren.Controls.OutlookControls.FillDirection.Vertical)
        Me.btnCANCEL.GradientColorsPressed = New Renvaren.Controls.OutlookControls.GradientColor(System.Drawing.Color.Black, System.Drawing.Color.LightGray, Renvaren.Controls.OutlookControls.FillDirection.Vertical)
        Me.btnCANCEL.ImageDefault = CType(resources.GetObject("btnCANCEL.ImageDefault"), System.Drawing.Image)
        Me.btnCANCEL.Location = New System.Drawing.Point(4, 161)
        Me.btnCANCEL.MaxStretchImageSize = New System.Drawing.Size(-1, -1)
        Me.btnCANCEL.Name = "btnCANCEL"
        Me.btnCANCEL.PressedBackColor = System.Drawing.Color.Gold
        Me.btnCANCEL.PressedBorderColor = System.Drawing.Color.SteelBlue
        Me.btnCANCEL.Size = New System.Drawing.Size(75, 75)
        Me.btnCANCEL.StretchImage = True
        Me.btnCANCEL.TabIndex = 5
        Me.btnCANCEL.TextLocation = New System.Drawing.Point(-1, -1)
        Me.btnCANCEL.VistaButtonInflate = New System.Drawing.Size(-4, -4)
        '
        'frmConfirm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCANCEL)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblMSG)
        Me.Controls.Add(Me.lblProgName1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmConfirm"
        Me.Text = "MemoMe"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCANCEL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMSG As System.Windows.Forms.Label
    Friend WithEvents lblProgName1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnCANCEL As Renvaren.Controls.OutlookControls.ImageButton
End Class
