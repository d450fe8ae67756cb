' Runs a modal sign-in dialog that checks a user name and password against a SOAP service and
' exposes the outcome through read-only properties. Load resets the flags. The sync button builds
' and posts the request through UserAuthenticationResponse, and cancel marks the dialog canceled
' and closes it. Callers read isAuthenticated, isCanceled and authResponse after the dialog ends,
' and these hold whatever the last button press set. Progress text goes through progressMsg, which
' pumps window messages so the label updates while the blocking request runs.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports MSXML
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Text

Public Class frmLogin

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Private Variables "
    ''' <summary>
    ''' These flags are set only by Load and the button handlers, and are read back through
    ''' isAuthenticated and isCanceled.
    ''' </summary>
    Private blnIsAuthenticated As Boolean
    Private blnIsCanceled As Boolean
    Private strAuthResponse As String
    Private strUserAgent As String
#End Region

#Region " Private Methods "
    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnIsCanceled = False
        blnIsAuthenticated = False
        ToolTip1.SetToolTip(pctHelp, "Help")

        ' When a user name is already filled in before the form shows, the register prompt and
        ' link are hidden and both buttons move down 10 pixels.
        If userName <> "" Then
            lblRegisterPrompt.Hide()
            lnkRegister.Hide()
            btnSync.Location = New Point(btnSync.Location.X, btnSync.Location.Y + 10)
            btnCancel.Location = New Point(btnCancel.Location.X, btnCancel.Location.Y + 10)
        End If
    End Sub

    Private Sub btnSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSync.Click
        blnIsCanceled = False
        ' A blank name or password skips the request entirely, so authResponse keeps whatever
        ' value it had before.
        If (userName = "" Or userPassword = "") Then
            blnIsAuthenticated = False
        Else
            ' authenticate the user here
            lblRegisterPrompt.Hide()
            lnkRegister.Hide()
            progressMsg = "Authenticating with NorbeLio..."
            Try
                ' Setting progressMsg first makes the message visible before this call blocks.
                strAuthResponse = UserAuthenticationResponse()
            Catch ex As Exception
                ' the server could not be reached: say why, and keep the dialog open
                blnIsAuthenticated = False
                progressMsg = ex.Message
                Me.DialogResult = DialogResult.None
                Exit Sub
            End Try
            ' A non-200 status leaves the function result as Nothing, which VB compares equal to
            ' an empty string, so that case also counts as a failure here.
            If strAuthResponse = BAD_AUTH_RESPONSE Or strAuthResponse = "" Then
                blnIsAuthenticated = False
            Else
                blnIsAuthenticated = True
            End If

        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        blnIsCanceled = True
        blnIsAuthenticated = False
        Me.Close()
    End Sub

#End Region

#Region " Public Properties "
    Public Property userName() As String
        Get
            Return txtUserName.Text
        End Get
        Set(ByVal Value As String)
            txtUserName.Text = Value
        End Set
    End Property
    Public Property userPassword() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property
    Public ReadOnly Property isAuthenticated() As Boolean
        Get
            Return blnIsAuthenticated
        End Get
    End Property
    Public ReadOnly Property isCanceled() As Boolean
        Get
            Return blnIsCanceled
        End Get
    End Property
    Public ReadOnly Property authResponse() As String
        Get
            Return strAuthResponse
        End Get
    End Property
    Public Property progressMsg() As String
        Get
            Return lblProgress.Text
        End Get
        Set(ByVal Value As String)
            lblProgress.Text = Value
            ' DoEvents lets the label repaint before control returns to code that may go straight
            ' into the synchronous request and hold the UI thread.
            Application.DoEvents()
        End Set
    End Property
#End Region

#Region " Public Methods "
    Public Function UserAuthenticationResponse() As String
        Dim strXMLRequest As String
        Dim XMLResponse As MSXML.DOMDocument
        Dim content As String
        Dim XMLHTTPRequest As MSXML.XMLHTTPRequest = New MSXML.XMLHTTPRequest
        XMLResponse = New MSXML.DOMDocument
        strUserAgent = "Outlook Plugin/" & APP_VERSION
        ' SecurityElement.Escape turns XML-special characters into entities, so a password such as
        ' a<b is sent as a&lt;b and keeps the envelope well formed; the user agent is inserted
        ' unescaped.
        strXMLRequest = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & _
        "<SOAP-ENV:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" " & _
        "xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" " & _
        "xmlns:SOAP-ENC=""http://schemas.xmlsoap.org/soap/encoding/"" " & _
        "xmlns:SOAP-ENV=""http://schemas.xmlsoap.org/soap/envelope/"" " & _
        "xmlns:clr=""http://schemas.microsoft.com/soap/encoding/clr/1.0"" " & _
        "SOAP-ENV:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/"">" & vbCrLf & _
            "<SOAP-ENV:Body>" & vbCrLf & _
            "<ns1:authUser xmlns:ns1=""urn:SOAP_Outlook_Import_Server"">" & vbCrLf & _
            "<username>" & System.Security.SecurityElement.Escape(userName) & "</username>" & vbCrLf & _
            "<password>" & System.Security.SecurityElement.Escape(userPassword) & "</password>" & vbCrLf & _
            "<useragent>" & strUserAgent & "</useragent>" & vbCrLf & _
            "</ns1:authUser>" & vbCrLf & _
            "</SOAP-ENV:Body>" & vbCrLf & _
        "</SOAP-ENV:Envelope>"


        ' The False argument makes the send synchronous, so responseText and status are already
        ' filled in when the next lines read them.
        XMLHTTPRequest.open("post", SOAP_SERVER_URL, False)
        XMLHTTPRequest.setRequestHeader("Content-Type", "text/xml")
        XMLHTTPRequest.setRequestHeader("SOAPAction", AUTH_USER_SOAP_METHOD)
        XMLHTTPRequest.send(strXMLRequest)
        content = XMLHTTPRequest.responseText
        ' The DOM's text property joins every text node of the parsed reply, so the returned
        ' string is all the text content the server sent back, not a single element.
        XMLResponse.loadXML(content)
        ' a fault or an error status is no answer
        If XMLHTTPRequest.status = 200 Then UserAuthenticationResponse = XMLResponse.text

    End Function
#End Region

    Private Sub lnkRegister_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRegister.LinkClicked
        ' load the registration site
        StartBrowser(FR_REGISTER)
    End Sub

    Private Sub pctHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pctHelp.Click
        Dim myhelp As New frmHelp
        ' ShowDialog blocks until the help form closes, and the form is disposed only after that.
        myhelp.ShowDialog()
        myhelp.Dispose()
    End Sub
End Class
