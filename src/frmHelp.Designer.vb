Partial Class frmHelp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lnkHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents pctLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblPluginVersion As System.Windows.Forms.Label
    Friend WithEvents txtCopyRight As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmHelp))
        Me.btnClose = New System.Windows.Forms.Button
        Me.lnkHelp = New System.Windows.Forms.LinkLabel
        Me.lnkRegister = New System.Windows.Forms.LinkLabel
        Me.pctLogo = New System.Windows.Forms.PictureBox
        Me.lblPluginVersion = New System.Windows.Forms.Label
        Me.txtCopyRight = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(115, 257)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'lnkHelp
        '
        Me.lnkHelp.Location = New System.Drawing.Point(65, 230)
        Me.lnkHelp.Name = "lnkHelp"
        Me.lnkHelp.Size = New System.Drawing.Size(168, 24)
        Me.lnkHelp.TabIndex = 1
        Me.lnkHelp.TabStop = True
        Me.lnkHelp.Text = "NorbeLio Help"
        Me.lnkHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lnkRegister
        '
        Me.lnkRegister.Location = New System.Drawing.Point(64, 209)
        Me.lnkRegister.Name = "lnkRegister"
        Me.lnkRegister.Size = New System.Drawing.Size(168, 24)
        Me.lnkRegister.TabIndex = 2
        Me.lnkRegister.TabStop = True
        Me.lnkRegister.Text = "Register with NorbeLio"
        Me.lnkRegister.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pctLogo
        '
        Me.pctLogo.Image = CType(resources.GetObject("pctLogo.Image"), System.Drawing.Image)
        Me.pctLogo.Location = New System.Drawing.Point(0, 0)
        Me.pctLogo.Name = "pctLogo"
        Me.pctLogo.Size = New System.Drawing.Size(300, 56)
        Me.pctLogo.TabIndex = 91
        Me.pctLogo.TabStop = False
        '
        'lblPluginVersion
        '
        Me.lblPluginVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPluginVersion.Location = New System.Drawing.Point(8, 65)
        Me.lblPluginVersion.Name = "lblPluginVersion"
        Me.lblPluginVersion.Size = New System.Drawing.Size(272, 16)
        Me.lblPluginVersion.TabIndex = 92
        Me.lblPluginVersion.Text = "NorbeLio Outlook Plugin    Version "
        Me.lblPluginVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCopyRight
        '
        Me.txtCopyRight.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtCopyRight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCopyRight.Location = New System.Drawing.Point(24, 96)
        Me.txtCopyRight.Multiline = True
        Me.txtCopyRight.Name = "txtCopyRight"
        Me.txtCopyRight.Size = New System.Drawing.Size(248, 112)
        Me.txtCopyRight.TabIndex = 93
        Me.txtCopyRight.Text = "Copyright 2005-2006  NorbeLio"
        Me.txtCopyRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmHelp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(294, 287)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCopyRight)
        Me.Controls.Add(Me.lblPluginVersion)
        Me.Controls.Add(Me.pctLogo)
        Me.Controls.Add(Me.lnkRegister)
        Me.Controls.Add(Me.lnkHelp)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Help"
        Me.ResumeLayout(False)

    End Sub

End Class
