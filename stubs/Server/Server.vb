' Stand-in for the NorbeLio SOAP server (the nusoap class SOAP_Outlook_Import_Server) with its two
' methods, authUser and sendEvents, on a port of this machine.
' Usage: Server.exe PORT NAME:PASSWORD [NAME:PASSWORD ...]
' authUser is also the licence check, and this stand-in never grants a licence: a known account
' gets "signup" (not activated), any other name or password "badauth".
' sendEvents prints each event it gets, with the authcode and the autosubmit flag, and answers "ok".
Module Server

    ' the one address at which the NorbeLio server answers
    Private Const SERVER_URL As String = "http://www.calendar-sync.example/includes/nusoap/outlook_server_new.php/SOAP_Outlook_Import_Server"
    Private accounts As New Dictionary(Of String, String)

    Sub Main(ByVal args() As String)
        For Each account In args.Skip(1)
            Dim parts() As String = account.Split(New Char() {":"c}, 2)
            accounts(parts(0)) = parts(1)
        Next
        Dim listener As New Net.HttpListener()
        ' "*" answers requests that come through a proxy setting, whatever host they name
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("NorbeLio server stand-in listening on port " & args(0))
        Do
            Dim context As Net.HttpListenerContext = listener.GetContext()
            If context.Request.RawUrl <> SERVER_URL Then
                context.Response.StatusCode = 404
                context.Response.Close()
                Continue Do
            End If
            Dim answer As String
            Try
                Dim request As New Xml.XmlDocument()
                request.Load(context.Request.InputStream)
                answer = Respond(request)
            Catch ex As Xml.XmlException
                answer = Nothing
            End Try
            Dim body As String = If(answer Is Nothing, _
                "<SOAP-ENV:Fault><faultcode>SOAP-ENV:Client</faultcode><faultstring>Bad request</faultstring></SOAP-ENV:Fault>", _
                "<ns1:Response xmlns:ns1=""urn:SOAP_Outlook_Import_Server""><return>" & answer & "</return></ns1:Response>")
            Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<SOAP-ENV:Envelope xmlns:SOAP-ENV=""http://schemas.xmlsoap.org/soap/envelope/""><SOAP-ENV:Body>" & _
                body & "</SOAP-ENV:Body></SOAP-ENV:Envelope>")
            context.Response.StatusCode = If(answer Is Nothing, 500, 200)
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ' the answer to a request, or Nothing for a fault
    Private Function Respond(ByVal request As Xml.XmlDocument) As String
        Dim method As Xml.XmlElement = request.SelectSingleNode("/*[local-name()='Envelope']/*[local-name()='Body']/*")
        If method Is Nothing Then Return Nothing
        Select Case method.LocalName
            Case "authUser"
                Dim password As String = Nothing
                If accounts.TryGetValue(Value(method, "username"), password) AndAlso password = Value(method, "password") Then
                    Return "signup"
                End If
                Return "badauth"
            Case "sendEvents"
                Dim authCode As String = Value(method, "authcode")
                If authCode = "" Then Return Nothing
                Dim autoSubmitFlag As String = Value(method, "autosubmitflag")
                For Each item As Xml.XmlElement In method.SelectNodes("*/item")
                    Console.WriteLine("event for " & authCode & ", autosubmit " & autoSubmitFlag & ": " & _
                        Value(item, "year") & "-" & Value(item, "month") & "-" & Value(item, "day") & " " & Value(item, "time") & _
                        ", notify " & Value(item, "pre_notify") & ", recurring " & Value(item, "recurring") & ", " & Value(item, "desc"))
                Next
                Return "ok"
        End Select
        Return Nothing
    End Function

    ' the text of a child element, following the SOAP encoding's href to a shared value
    Private Function Value(ByVal parent As Xml.XmlElement, ByVal name As String) As String
        Dim element As Xml.XmlElement = parent.SelectSingleNode("*[local-name()='" & name & "']")
        If element Is Nothing Then Return ""
        If element.HasAttribute("href") Then
            element = parent.OwnerDocument.SelectSingleNode("//*[@id='" & element.GetAttribute("href").Substring(1) & "']")
        End If
        Return element.InnerText
    End Function

End Module
