''' <summary>
''' Shared constants for the add-in: remote endpoints, SOAP class and method names, file and toolbar
''' names, server status words and the per-sync event cap, plus a helper that opens an address in a
''' browser. Connect compares server replies against the status strings here, so they must match
''' exactly.
''' </summary>
Module [Global]

    ' application version
    Public Const APP_VERSION As String = "1.2.1"

    ' SOAP server references
    Public Const SOAP_OLD_SERVER As String = "http://www.calendar-sync.example/includes/nusoap/outlook_server.php"
    Public Const SOAP_SERVER As String = "http://www.calendar-sync.example/includes/nusoap/outlook_server_new.php"
    Public Const OUTLOOK_LOAD_SERVER As String = "http://calendar-sync.example/fr/index.php"

    ' NorbeLio remote links
    Public Const FR_SIGN_IN As String = "http://calendar-sync.example/fr/index.php"
    Public Const FR_BUY As String = "http://calendar-sync.example/fr/index.php?action=buy"
    Public Const FR_REGISTER As String = "http://www.calendar-sync.example/fr/outlook-plugin-register.php"
    Public Const FR_HELP As String = "http://www.calendar-sync.example/fr/outlook-plugin-help.php"
    Public Const FR_UPGRADE As String = "http://www.calendar-sync.example/fr/outlook-plugin-upgrade.php"

    ' SOAP class, methods and server URL
    Public Const SOAP_CLASS As String = "SOAP_Outlook_Import_Server"
    Public Const SEND_EVENTS_SOAP_METHOD As String = "sendEvents"
    Public Const AUTH_USER_SOAP_METHOD As String = "authUser"
    ''' <summary>
    ''' Same address as SOAP_SERVER with the class name appended; PostSOAPMsg posts here.
    ''' </summary>
    Public Const SOAP_SERVER_URL As String = "http://www.calendar-sync.example/includes/nusoap/outlook_server_new.php" _
        & "/" & SOAP_CLASS

    ' NorbeLio toolbar and file names
    Public Const FR_TOOLBAR_NAME As String = "NorbeLio"
    Public Const APPT_SOAP_FILE_NAME As String = "OutlookAppointments_SOAP.xml"
    Public Const USER_PROFILE_FILE_NAME As String = "UserProfile.dat"

    ' authentication response constants
    Public Const EXPIRED_AUTH_RESPONSE As String = "expired"
    Public Const SIGNUP_AUTH_RESPONSE As String = "signup"
    ''' <summary>
    ''' PostSOAPMsg reports success only when the reply text equals this exactly.
    ''' </summary>
    Public Const SOAP_POST_CONFIRMATION As String = "ok"
    Public Const BAD_AUTH_RESPONSE As String = "badauth"
    Public Const UPGRADE_AUTH_RESPONSE As String = "upgrade"

    ' Maximum events for each Sync transaction
    Public Const MAX_EVENTS As Integer = 1000

    ' Open a web address in the browser: the shell's default on Windows, xdg-open elsewhere
    Public Sub StartBrowser(ByVal onLineAddress As String)
        ' On Unix the address goes to xdg-open; elsewhere Process.Start hands it to the shell's
        ' default handler.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", onLineAddress)
        Else
            System.Diagnostics.Process.Start(onLineAddress)
        End If
    End Sub

End Module
