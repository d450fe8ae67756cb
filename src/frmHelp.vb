Public Class frmHelp
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub lnkRegister_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRegister.LinkClicked
        '' Start a new Web browser process.
        Me.Close()
        StartBrowser(FR_REGISTER)
    End Sub
    '//Help Site
    Private Sub lnkHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHelp.LinkClicked
        '' Start a new Web browser process.
        Me.Close()
        StartBrowser(FR_HELP)
    End Sub

    Private Sub frmHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The designer's label text is a prefix ending in "Version ", so the number is appended,
        ' not assigned.
        Me.lblPluginVersion.Text = Me.lblPluginVersion.Text & APP_VERSION
        ' The double vbCrLf leaves a blank line before the warning, and the multiline box wraps
        ' the long sentence.
        Me.txtCopyRight.Text = Me.txtCopyRight.Text & vbCrLf & vbCrLf & "Warning: This program is protected by copyright law and international treaties." & vbCrLf & "Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent under the law."
    End Sub
End Class
