Option Strict Off
Option Explicit On

Partial Class frmLogin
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents chkMultipleCal As System.Windows.Forms.CheckBox
    Friend WithEvents lnkRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents chkAutoSubmit As System.Windows.Forms.CheckBox
    Friend WithEvents pctLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pctHelp As System.Windows.Forms.PictureBox
    Friend WithEvents btnSync As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblRegisterPrompt As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogin))
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.btnSync = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.chkMultipleCal = New System.Windows.Forms.CheckBox()
        Me.lnkRegister = New System.Windows.Forms.LinkLabel()
        Me.chkAutoSubmit = New System.Windows.Forms.CheckBox()
        Me.pctLogo = New System.Windows.Forms.PictureBox()
        Me.pctHelp = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblRegisterPrompt = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblUserName
        '
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(28, 64)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(78, 16)
        Me.lblUserName.TabIndex = 79
        Me.lblUserName.Text = "User Name:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSync
        '
        Me.btnSync.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSync.Location = New System.Drawing.Point(93, 155)
        Me.btnSync.Name = "btnSync"
        Me.btnSync.Size = New System.Drawing.Size(80, 24)
        Me.btnSync.TabIndex = 4
        Me.btnSync.Text = "Synchronize"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(189, 155)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(130, 64)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(166, 20)
        Me.txtUserName.TabIndex = 0
        Me.txtUserName.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(130, 96)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(166, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.Text = ""
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(28, 96)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(78, 16)
        Me.lblPassword.TabIndex = 69
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProgress
        '
        Me.lblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(40, 210)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(280, 16)
        Me.lblProgress.TabIndex = 49
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkMultipleCal
        '
        Me.chkMultipleCal.Location = New System.Drawing.Point(29, 126)
        Me.chkMultipleCal.Name = "chkMultipleCal"
        Me.chkMultipleCal.Size = New System.Drawing.Size(160, 16)
        Me.chkMultipleCal.TabIndex = 2
        Me.chkMultipleCal.Text = "Multiple Calendars/Profiles"
        '
        'lnkRegister
        '
        Me.lnkRegister.Location = New System.Drawing.Point(112, 203)
        Me.lnkRegister.Name = "lnkRegister"
        Me.lnkRegister.Size = New System.Drawing.Size(160, 21)
        Me.lnkRegister.TabIndex = 7
        Me.lnkRegister.TabStop = True
        Me.lnkRegister.Text = "Register with NorbeLio"
        Me.lnkRegister.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkAutoSubmit
        '
        Me.chkAutoSubmit.Location = New System.Drawing.Point(212, 126)
        Me.chkAutoSubmit.Name = "chkAutoSubmit"
        Me.chkAutoSubmit.Size = New System.Drawing.Size(128, 16)
        Me.chkAutoSubmit.TabIndex = 3
        Me.chkAutoSubmit.Text = "Auto Submit Events"
        '
        'pctLogo
        '
        Me.pctLogo.Image = CType(resources.GetObject("pctLogo.Image"), System.Drawing.Image)
        Me.pctLogo.Location = New System.Drawing.Point(0, 0)
        Me.pctLogo.Name = "pctLogo"
        Me.pctLogo.Size = New System.Drawing.Size(360, 56)
        Me.pctLogo.TabIndex = 90
        Me.pctLogo.TabStop = False
        '
        'pctHelp
        '
        Me.pctHelp.Image = CType(resources.GetObject("pctHelp.Image"), System.Drawing.Image)
        Me.pctHelp.Location = New System.Drawing.Point(329, 208)
        Me.pctHelp.Name = "pctHelp"
        Me.pctHelp.Size = New System.Drawing.Size(16, 16)
        Me.pctHelp.TabIndex = 91
        Me.pctHelp.TabStop = False
        '
        'lblRegisterPrompt
        '
        Me.lblRegisterPrompt.Location = New System.Drawing.Point(16, 187)
        Me.lblRegisterPrompt.Name = "lblRegisterPrompt"
        Me.lblRegisterPrompt.Size = New System.Drawing.Size(320, 16)
        Me.lblRegisterPrompt.TabIndex = 92
        Me.lblRegisterPrompt.Text = "If you do not have a NorbeLio account, please register:"
        Me.lblRegisterPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLogin
        '
        Me.AcceptButton = Me.btnSync
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(354, 231)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblRegisterPrompt)
        Me.Controls.Add(Me.pctHelp)
        Me.Controls.Add(Me.pctLogo)
        Me.Controls.Add(Me.chkAutoSubmit)
        Me.Controls.Add(Me.lnkRegister)
        Me.Controls.Add(Me.chkMultipleCal)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSync)
        Me.Controls.Add(Me.lblUserName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.ResumeLayout(False)

    End Sub

End Class
