' Outlook add-in that puts a toolbar with a sync button in the explorer window and, on click,
' uploads future calendar appointments. OnConnection builds the toolbar unless IsEmailWindowUp
' finds a matching Outlook process. The click handler loads name=value settings into
' arrUserProperties and re-shows a login form until it reports success. It then serializes
' appointments with SoapFormatter to an XML file, wraps that file's body in a sendEvents call,
' posts it and opens a browser page. SOAPSerialize must run before PostSOAPMsg, since it sets
' strSyncUpFullPath, the file PostSOAPMsg reads.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices

''' <summary>
''' COM identity under which the class is registered, so the host can create it by ProgId as an
''' add-in.
''' </summary>
<Guid("4BC0231B-3E74-42F7-A77F-26AF81AB0022"), ProgId("MimeTra.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2

    Private applicationObject As Object
    Private addInInstance As Object
    ''' <summary>
    ''' WithEvents wires cmdSyncUp_Click to whatever button is assigned here, so the assignments in
    ''' CreateFlashReminderToolbar also hook the handler.
    ''' </summary>
    Private WithEvents cmdSyncUp As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' Shared by CreateFlashReminderToolbar, SOAPSerialize and OnBeginShutdown; each of the first
    ''' two creates the object again and releases it through DisposeObject before returning.
    ''' </summary>
    Private objApp As Outlook.Application
    Private objExplorer As Outlook.Explorer

    ''' <summary>
    ''' Per-user base folder; the profile file and the SOAP file both go in the subfolder built on
    ''' the next line.
    ''' </summary>
    Dim userSettingsPath As String = Environment.GetEnvironmentVariable("USERPROFILE") & "\Local Settings\Application Data\"
    Dim strUserProfilePath As String = userSettingsPath & "NorbeLio"
    Dim strSyncUpFullPath As String
    ''' <summary>
    ''' In-memory settings; Nothing until ReadUserProfile reads a line containing "=" or
    ''' PutUserPropVal adds an entry. It lives as long as this instance, so values carry over
    ''' between clicks.
    ''' </summary>
    Dim arrUserProperties() As UserProperties

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        ' References are released before the forced collection so their wrappers have no
        ' outstanding references left to keep them alive.
        DisposeObject(objExplorer)
        DisposeObject(objApp)

        ' this call here will invoke the finalizer of all COM 
        ' object that do not have any outstanding reference left
        System.GC.Collect()
        ' this call ensures that the finalizer has been called.
        System.GC.WaitForPendingFinalizers()

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

    End Sub

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        applicationObject = application
        addInInstance = addInInst
        ' The toolbar is set up only when no Outlook process with "~" in its executable path is
        ' found.
        If Not IsEmailWindowUp() Then CreateFlashReminderToolbar()
    End Sub

    ''' <summary>
    ''' Finds the toolbar by name and the button by tag and adds each only when missing. Both are
    ''' added with Temporary:=False, so they persist across sessions and later calls reuse them
    ''' instead of duplicating them.
    ''' </summary>
    Public Sub CreateFlashReminderToolbar()

        Dim bToolbarFound As Boolean
        Dim lastError As Integer
        Dim objExplorerCmdBars, objToolbar, objControls As Object
        Dim myCmdBar As Microsoft.Office.Core.CommandBar

        Try
            'Establish connection, if necessary
            objApp = CreateObject("Outlook.Application")
            objExplorer = objApp.ActiveExplorer()

            ' Get the Explorer commandbars collection
            objExplorerCmdBars = objExplorer.CommandBars

            ' Determine whether or not FRSyncUp toolbar exists
            For Each objToolbar In objExplorerCmdBars
                ' Reassigned on every pass, so after a full loop with no match it holds False from
                ' the last comparison.
                bToolbarFound = (objToolbar.Name = FR_TOOLBAR_NAME)
                If bToolbarFound Then Exit For
            Next objToolbar

            ' Add FRSyncUp toolbar if necessary
            If Not bToolbarFound Then
                objToolbar = objExplorerCmdBars.Add(FR_TOOLBAR_NAME, _
                        Microsoft.Office.Core.MsoBarPosition.msoBarTop, _
                        Microsoft.Office.Core.MsoBarType.msoBarTypeNormal, _
                        Temporary:=False)
            End If
            objControls = objToolbar.Controls

            ' Add FRSyncUp buttons if they are missing: cmdSyncUp
            myCmdBar = objExplorerCmdBars.Item(FR_TOOLBAR_NAME)
            ' The tag is the lookup key; it must stay equal to the value set below, or each start
            ' adds another button.
            cmdSyncUp = myCmdBar.FindControl(Tag:="cmdSyncUpTag")

            If cmdSyncUp Is Nothing Then
                ' Before:=1 places the button first on the toolbar.
                cmdSyncUp = objControls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, _
                    Before:=1, _
                    Temporary:=False)
                With cmdSyncUp
                    .Tag = "cmdSyncUpTag"
                    .Caption = "NorbeLio &Sync"
                    .TooltipText = "Sync Outlook Calendar with NorbeLio"
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    .FaceId = 688
                End With
            End If
            ' Set the command bar's visible property to True
            objToolbar.Visible = True

        Catch ex As Exception

            ' The exception is shown unless the last Win32 error code is 127; either way control
            ' falls through to the releases below.
            lastError = Marshal.GetLastWin32Error()
            If lastError <> 127 Then MsgBox(ex.ToString, MsgBoxStyle.Critical)

        End Try

        ' Runs after success or failure; variables never assigned are Nothing, and DisposeObject
        ' returns at once for them.
        DisposeObject(objControls)
        DisposeObject(objToolbar)
        DisposeObject(objExplorerCmdBars)
        DisposeObject(objExplorer)
        DisposeObject(objApp)
    End Sub

    Public Sub cmdSyncUp_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles cmdSyncUp.Click

        Dim numEventsSaved As Integer
        ' One form instance serves the modal login, its retries and the modeless progress display.
        Dim frmLogin1 As New frmLogin()

        Try

            Dim isMultipleCal, isAutoSubmit As Boolean
            Dim authMsg As String
            ' Must come before the lookups; with no profile file the array is unchanged and every
            ' lookup returns "".
            ReadUserProfile()

            frmLogin1.userName = GetUserPropVal("userName")
            ' Booleans are stored as Boolean.ToString text, so "True" is the only value that
            ' checks the box.
            frmLogin1.chkMultipleCal.Checked = GetUserPropVal("multipleCal") = "True"
            frmLogin1.chkAutoSubmit.Checked = GetUserPropVal("autoSubmit") = "True"
            ' With a remembered user name, the tab order starts at the password box instead.
            If frmLogin1.userName <> "" Then
                frmLogin1.txtPassword.TabIndex = 0
                frmLogin1.chkMultipleCal.TabIndex = 1
                frmLogin1.chkAutoSubmit.TabIndex = 2
                frmLogin1.btnSync.TabIndex = 3
                frmLogin1.btnCancel.TabIndex = 4
                frmLogin1.txtUserName.TabIndex = 5
            Else
                frmLogin1.txtUserName.TabIndex = 0
                frmLogin1.txtPassword.TabIndex = 1
                frmLogin1.chkMultipleCal.TabIndex = 2
                frmLogin1.chkAutoSubmit.TabIndex = 3
                frmLogin1.btnSync.TabIndex = 4
                frmLogin1.btnCancel.TabIndex = 5
                frmLogin1.lnkRegister.TabIndex = 6
            End If
            frmLogin1.ShowDialog()
            If frmLogin1.isCanceled Then Exit Sub

            ' Re-shows the dialog until the form reports authentication with both fields filled;
            ' cancelling at any point returns without saving settings.
            Do While Not frmLogin1.isAuthenticated Or frmLogin1.userName = "" Or frmLogin1.userPassword = ""
                frmLogin1.progressMsg = ""
                If frmLogin1.userName = "" Or frmLogin1.userPassword = "" Then
                    MsgBox("Please enter UserName and Password", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Else
                    MsgBox("Invalid UserName or Password", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                End If
                frmLogin1.ShowDialog()
                If frmLogin1.isCanceled Then Exit Sub

            Loop
            Dim uName As String = frmLogin1.userName
            ' Either one of the status words checked below or the code sent with the events and
            ' the browser links.
            authMsg = frmLogin1.authResponse
            isMultipleCal = frmLogin1.chkMultipleCal.Checked
            isAutoSubmit = frmLogin1.chkAutoSubmit.Checked
            ' Settings change only in memory here; WriteUserProfile near the end saves them, so
            ' the status exits below and any exception leave the file untouched.
            PutUserPropVal("userName", uName)
            PutUserPropVal("multipleCal", isMultipleCal.ToString)
            PutUserPropVal("autoSubmit", isAutoSubmit.ToString)

            If authMsg = EXPIRED_AUTH_RESPONSE Then
                MsgBox("Your NorbeLio Outlook Sync Plugin has expired. Please click ""OK"" to continue.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Exit Sub
            ElseIf authMsg = SIGNUP_AUTH_RESPONSE Then
                MsgBox("NorbeLio Outlook Sync Plugin has not been activated. Please sign in with NorbeLio", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                StartBrowser(FR_SIGN_IN)
                Exit Sub
            ElseIf authMsg = UPGRADE_AUTH_RESPONSE Then
                MsgBox("NorbeLio Outlook Sync Plugin should be upgraded to the latest version", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                StartBrowser(FR_UPGRADE & "?uid=" & uName)
                Exit Sub
            End If
            frmLogin1.Show()
            frmLogin1.Cursor = Windows.Forms.Cursors.WaitCursor
            frmLogin1.progressMsg = "Saving events in XML document..."
            ' numEventsSaved comes back as -1 when the folder pick was cancelled, 0 when no future
            ' items were found, or the count saved; for example, 3 future appointments give 3, a
            ' post, and "3 events sent".
            SOAPSerialize(uName, authMsg, isMultipleCal, numEventsSaved)
            If numEventsSaved > 0 Then
                frmLogin1.progressMsg = "Sending events to NorbeLio..."
                If PostSOAPMsg(authMsg, isAutoSubmit) Then
                    frmLogin1.Cursor = Windows.Forms.Cursors.Default
                    MsgBox(numEventsSaved & " events sent to NorbeLio", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                    PutUserPropVal("numEvents", CStr(numEventsSaved))
                    If frmLogin1.chkAutoSubmit.Checked = False Then
                        StartBrowserLoadEvents(authMsg)
                    Else
                        StartBrowserAutoSubmitEvents(authMsg)
                    End If
                Else
                    frmLogin1.Cursor = Windows.Forms.Cursors.Default
                End If
            Else
                ' -1 means the user cancelled the folder choice, so no message is shown.
                If numEventsSaved <> -1 Then MsgBox("No future events found in your calendar", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If
            WriteUserProfile()
            frmLogin1.Close()

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
            frmLogin1.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the file written by SOAPSerialize and inserts a sendEvents element carrying the auth
    ''' code and flag just inside SOAP-ENV:Body. The result is True only when the parsed response
    ''' text equals SOAP_POST_CONFIRMATION.
    ''' </summary>
    Public Function PostSOAPMsg(ByVal authCode As String, _
                            ByVal autoSubmitFlag As Boolean) As Boolean

        Dim SReader As StreamReader
        Dim SOutputText As String
        Dim nuSOAP_XMLhttpRequest As MSXML.XMLHTTPRequest = New MSXML.XMLHTTPRequestClass()
        Dim xmlResp As MSXML.DOMDocument = New MSXML.DOMDocumentClass()

        SReader = File.OpenText(strSyncUpFullPath)
        Dim strBodyEnd, strBodyStart, SSOAP_msgstring As String
        SSOAP_msgstring = SReader.ReadToEnd()
        SReader.Close()

        strBodyStart = "<SOAP-ENV:Body>" & vbCrLf & "<ns1:sendEvents xmlns:ns1=""urn:SOAP_Outlook_Import_Server"">" & _
        vbCrLf & "<authcode>" & authCode & "</authcode>" & _
        vbCrLf & "<autosubmitflag>" & autoSubmitFlag.ToString & "</autosubmitflag>" & _
        vbCrLf
        ' String.Replace affects every occurrence of the tag text; the closing tag is handled the
        ' same way so the inserted element wraps the original body content.
        SSOAP_msgstring = SSOAP_msgstring.Replace("<SOAP-ENV:Body>", strBodyStart)

        strBodyEnd = "</ns1:sendEvents>" & vbCrLf & "</SOAP-ENV:Body>" & vbCrLf
        SSOAP_msgstring = SSOAP_msgstring.Replace("</SOAP-ENV:Body>", strBodyEnd)

        ' The False argument makes send block until the reply arrives, so responseText is ready on
        ' the line after send.
        nuSOAP_XMLhttpRequest.open("post", SOAP_SERVER_URL, False)
        nuSOAP_XMLhttpRequest.setRequestHeader("Content-Type", "text/xml")

        nuSOAP_XMLhttpRequest.setRequestHeader("SOAPAction", SEND_EVENTS_SOAP_METHOD)

        nuSOAP_XMLhttpRequest.send(SSOAP_msgstring)
        SOutputText = nuSOAP_XMLhttpRequest.responseText

        xmlResp.loadXML(SOutputText)
        ' The text property joins every text node of the parsed reply; if the reply does not
        ' parse, it is empty and the comparison fails.
        Dim responseText As String = xmlResp.text

        DisposeObject(nuSOAP_XMLhttpRequest)
        DisposeObject(SReader)
        DisposeObject(xmlResp)

        Return responseText = SOAP_POST_CONFIRMATION

    End Function

    ''' <summary>
    ''' Collects future appointments from the default calendar or a picked one and writes them as a
    ''' SoapFormatter array. It reports the count through eventCounter, which the caller uses to
    ''' decide whether to post.
    ''' </summary>
    Public Sub SOAPSerialize(ByVal userName As String, _
                            ByVal authResp As String, ByVal isMultipleCal As Boolean, ByRef eventCounter As Integer)
        Dim ThisOutlookEvent() As OutlookEvent
        Dim objSoap As SoapFormatter = New SoapFormatter()
        Dim objNameSpace As Outlook.NameSpace
        Dim objItems As Outlook.Items
        Dim objItem As Outlook.AppointmentItem
        Dim objFolder As Outlook.MAPIFolder

        ' create Outlook object and select multiple mailbox, when necessary.
        objApp = CreateObject("Outlook.Application")
        objNameSpace = objApp.GetNamespace("MAPI")
        ' select user name to obtain multiple logins for the same user name
        strSyncUpFullPath = userSettingsPath & "NorbeLio"
        IO.Directory.CreateDirectory(strSyncUpFullPath)
        strSyncUpFullPath = strSyncUpFullPath & "\" & APPT_SOAP_FILE_NAME 'SOAP xml file
        ' With multiple calendars the user picks a folder: cancelling returns -1 with no file
        ' written, and a non-calendar folder prompts again.
        If isMultipleCal Then
PickFolder_SOAP:
            objFolder = objNameSpace.PickFolder
            If objFolder Is Nothing Then
                eventCounter = -1
                DisposeObject(objSoap)
                DisposeObject(objItem)
                DisposeObject(objFolder)
                DisposeObject(objItems)
                DisposeObject(objNameSpace)
                DisposeObject(objExplorer)
                DisposeObject(objApp)
                Exit Sub
            ElseIf objFolder.DefaultItemType <> Outlook.OlItemType.olAppointmentItem Then
                MsgBox("Please pick Calendar folder", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                GoTo PickFolder_SOAP
            End If
        Else
            objFolder = objNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)
        End If
        objItems = objFolder.Items
        ' Sorting by Start before setting IncludeRecurrences makes Outlook expand recurring series
        ' into individual occurrences. A series with no end date never runs out of occurrences,
        ' which is why MAX_EVENTS exists.
        objItems.Sort("[Start]")
        objItems.IncludeRecurrences = True
        objItem = objItems.GetFirst
        eventCounter = 0
        ' TypeName gives "Nothing" once GetFirst or GetNext has no more items.
        Do While TypeName(objItem) <> "Nothing"
            ' Checked before each item, so at most MAX_EVENTS (1000) events are kept; past items
            ' do not count toward it.
            If eventCounter = MAX_EVENTS Then
                MsgBox("Maximum number of events per Sync transaction reached." & vbCrLf & _
                        "Check for possible recurring events with no End Date.", _
                        MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Exit Do
            End If
            With objItem
                Dim tmpOutlookEvent As New OutlookEvent()
                ' Items that start before now are read but not kept.
                If .Start >= Now() Then
                    tmpOutlookEvent.month = Month(.Start)
                    tmpOutlookEvent.day = Day(.Start)
                    tmpOutlookEvent.year = Year(.Start)
                    If .AllDayEvent Then
                        ' All-day events get a fixed time; others use an unpadded hour and a
                        ' two-digit minute, so 9:05 gives "9:05" and 14:30 gives "14:30".
                        tmpOutlookEvent.time = "9:00"
                    Else
                        tmpOutlookEvent.time = Hour(.Start) & ":" & Format(Minute(.Start), "00")
                    End If
                    If .ReminderSet Then
                        tmpOutlookEvent.pre_notify = .ReminderMinutesBeforeStart
                    Else
                        tmpOutlookEvent.pre_notify = "0"
                    End If
                    tmpOutlookEvent.recurring = .IsRecurring
                    tmpOutlookEvent.desc = .Subject
                    ' Grows the array by one for each kept event, so its length always equals
                    ' eventCounter.
                    ReDim Preserve ThisOutlookEvent(eventCounter)
                    ThisOutlookEvent(eventCounter) = tmpOutlookEvent
                    eventCounter = eventCounter + 1
                End If
            End With
            objItem = objItems.GetNext
        Loop
        ' With no events no file is written; the caller skips the post in that case.
        If eventCounter > 0 Then
            Dim fileWriter As New FileStream(strSyncUpFullPath, FileMode.Create, FileAccess.Write)
            Dim strWriter As New StreamWriter(fileWriter)
            ' The array goes straight onto fileWriter; closing strWriter also closes that stream.
            objSoap.Serialize(fileWriter, ThisOutlookEvent)
            strWriter.Close()
        End If

        DisposeObject(objSoap)
        DisposeObject(objItem)
        DisposeObject(objFolder)
        DisposeObject(objItems)
        DisposeObject(objNameSpace)
        DisposeObject(objExplorer)
        DisposeObject(objApp)
    End Sub

    ''' <summary>
    ''' Overwrites the profile with one name=value line per entry. It expects at least one entry,
    ''' which the click handler ensures by calling PutUserPropVal first.
    ''' </summary>
    Private Sub WriteUserProfile()
        Dim i As Integer
        IO.Directory.CreateDirectory(strUserProfilePath)
        Dim strUserProfileFullPath As String = strUserProfilePath & "\" & USER_PROFILE_FILE_NAME
        Dim fileWriter As New FileStream(strUserProfileFullPath, FileMode.Create, FileAccess.Write)
        Dim strWriter As New StreamWriter(fileWriter)
        For i = 0 To UBound(arrUserProperties)
            strWriter.WriteLine(arrUserProperties(i).propName & "=" & arrUserProperties(i).propValue)
        Next
        strWriter.Close()
    End Sub

    ''' <summary>
    ''' Splits each line at its first "=" and skips lines without one. InStr is 1-based: for
    ''' "userName=x" equalsPos is 9, so Substring(0, 8) gives "userName" and Substring(9) gives "x".
    ''' Read entries overwrite the array from index 0, and it ends sized to the lines read.
    ''' </summary>
    Private Sub ReadUserProfile()
        Dim i, equalsPos As Integer
        Dim lineItem As String
        Dim strUserProfileFullPath As String = strUserProfilePath & "\" & USER_PROFILE_FILE_NAME
        If Not File.Exists(strUserProfileFullPath) Then Exit Sub
        Dim SReader As StreamReader = File.OpenText(strUserProfileFullPath)
        i = 0
        Do While SReader.Peek() <> -1
            lineItem = SReader.ReadLine()
            equalsPos = InStr(lineItem, "=")
            If equalsPos > 0 Then
                ReDim Preserve arrUserProperties(i)
                arrUserProperties(i).propName = lineItem.Substring(0, equalsPos - 1)
                arrUserProperties(i).propValue = lineItem.Substring(equalsPos)
                i = i + 1
            End If
        Loop
        SReader.Close()
    End Sub

    ''' <summary>
    ''' Linear search returning the first entry with that name, or "" when the name or the whole
    ''' array is missing.
    ''' </summary>
    Private Function GetUserPropVal(ByVal propName As String) As String
        If arrUserProperties Is Nothing Then Return ""
        Dim i As Integer
        Dim propValue As String = ""
        For i = 0 To UBound(arrUserProperties)
            If arrUserProperties(i).propName = propName Then
                propValue = arrUserProperties(i).propValue
                Exit For
            End If
        Next
        Return propValue
    End Function

    ''' <summary>
    ''' Updates the first entry with that name or appends a new one; when the array is Nothing it
    ''' starts a one-element array.
    ''' </summary>
    Private Sub PutUserPropVal(ByVal propName As String, ByVal propValue As String)
        Dim i, nextIndex As Integer
        Dim foundPropName As Boolean
        If arrUserProperties Is Nothing Then
            ReDim Preserve arrUserProperties(0)
            arrUserProperties(0).propName = propName
            arrUserProperties(0).propValue = propValue
            foundPropName = True
        Else
            For i = 0 To UBound(arrUserProperties)
                foundPropName = arrUserProperties(i).propName = propName
                If foundPropName Then
                    arrUserProperties(i).propValue = propValue
                    Exit For
                End If
            Next
        End If
        If Not foundPropName Then
            nextIndex = UBound(arrUserProperties) + 1
            ReDim Preserve arrUserProperties(nextIndex)
            arrUserProperties(nextIndex).propName = propName
            arrUserProperties(nextIndex).propValue = propValue
        End If
    End Sub

    ''' <summary>
    ''' Runs a WMI query over all processes and takes the MOF text after "ExecutablePath = ". It
    ''' returns True at the first process whose path contains both "OUTLOOK.EXE" and "~".
    ''' </summary>
    Private Function IsEmailWindowUp() As Boolean
        Dim rstProcess As Boolean
        Dim oProcess As ManagementObject
        Dim strProcess As String
        Dim intPstart As Integer
        Dim strExePath As String

        ' Define a ManagementObjectSearcher that will perform
        ' the WMI query from the Win32_process table and provide
        ' access to the processes running on the computer.

        Dim objSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_process")

        ' Initialize the boolean return value to false in the
        ' event no matching process is found.
        rstProcess = False

        For Each oProcess In objSearcher.Get()
            ' Obtain the process properties of interest by name
            ' using the GetText method.

            'GetText(ByVal textFormat As System.Management.TextFormat) Gets a string in the given format containing all the property values exposed to the caller
            strProcess = oProcess.GetText(TextFormat.Mof)
            intPstart = InStr(strProcess, "ExecutablePath = ")
            ' InStr's 1-based position is used as a 0-based index, so the slice starts one
            ' character into the marker; when the marker is absent InStr gives 0 and the whole
            ' text is searched.
            strExePath = strProcess.Substring(intPstart)
            rstProcess = InStr(strExePath, "OUTLOOK.EXE") > 0 And InStr(strExePath, "~") > 0
            If rstProcess Then GoTo GetOut
        Next
GetOut:
        Return rstProcess
    End Function

    ''' <summary>
    ''' Calls ReleaseComObject until the count reaches zero, so the wrapper drops all its references
    ''' at once. The SystemException raised for a non-COM object is ignored.
    ''' </summary>
    Private Sub DisposeObject(ByVal obj As Object)
        Try
            If obj Is Nothing Then Exit Sub
            Dim lngRC As Integer
            lngRC = Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            Do While lngRC > 0
                lngRC = Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            Loop
        Catch ex As SystemException
        Finally
            obj = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Start browser to load events
    ''' </summary>
    Public Sub StartBrowserLoadEvents(ByVal authCode As String)
        Dim onLineAddress As String
        ' The two browser helpers differ only in the action value, import here and submit below.
        onLineAddress = OUTLOOK_LOAD_SERVER & "?action=import&auth_code=" & authCode
        StartBrowser(onLineAddress)
    End Sub

    ''' <summary>
    ''' Start browser to submit events
    ''' </summary>
    Public Sub StartBrowserAutoSubmitEvents(ByVal authCode As String)
        Dim onLineAddress As String
        onLineAddress = OUTLOOK_LOAD_SERVER & "?action=submit&auth_code=" & authCode
        StartBrowser(onLineAddress)
    End Sub

    ''' <summary>
    ''' One appointment as built in SOAPSerialize; SoapFormatter writes the field names as element
    ''' names, so renaming a field changes the posted XML.
    ''' </summary>
    <Serializable()> _
        Public Structure OutlookEvent
        Public day As String
        Public month As String
        Public year As String
        Public time As String
        Public pre_notify As String
        Public recurring As Boolean
        Public desc As String
    End Structure
    ''' <summary>
    ''' One settings entry, saved as a single name=value line in the profile file.
    ''' </summary>
    Public Structure UserProperties
        Public propName As String
        Public propValue As String
    End Structure

End Class
