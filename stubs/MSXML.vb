' Stand-in for MSXML: XMLHTTPRequest over System.Net.HttpWebRequest and DOMDocument over
' System.Xml.XmlDocument, with the members that MimeTra calls.
Namespace MSXML

    Public Class XMLHTTPRequest
        Private request As Net.HttpWebRequest
        Private response As String
        Private statusCode As Integer

        ''' <summary>
        ''' varAsync is ignored, so send always blocks until the answer is read; in MSXML an omitted
        ''' varAsync means an asynchronous call.
        ''' </summary>
        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing)
            request = CType(Net.WebRequest.Create(bstrUrl), Net.HttpWebRequest)
            request.Method = bstrMethod.ToUpperInvariant()
        End Sub

        Public Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String)
            If bstrHeader = "Content-Type" Then
                request.ContentType = bstrValue
            Else
                request.Headers(bstrHeader) = bstrValue
            End If
        End Sub

        Public Sub send(ByVal varBody As String)
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(varBody)
            End Using
            Dim answer As Net.WebResponse
            Try
                answer = request.GetResponse()
            Catch ex As Net.WebException When ex.Response IsNot Nothing
                ' an error status (a SOAP fault) still has its text
                answer = ex.Response
            End Try
            statusCode = CInt(CType(answer, Net.HttpWebResponse).StatusCode)
            Using reader As New IO.StreamReader(answer.GetResponseStream())
                response = reader.ReadToEnd()
            End Using
        End Sub

        Public ReadOnly Property responseText() As String
            Get
                Return response
            End Get
        End Property

        Public ReadOnly Property status() As Integer
            Get
                Return statusCode
            End Get
        End Property
    End Class

    Public Class XMLHTTPRequestClass
        Inherits XMLHTTPRequest
    End Class

    Public Class DOMDocument
        Private document As New Xml.XmlDocument()

        ' False, and an empty document, where the text is not XML
        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Try
                document.LoadXml(bstrXML)
                Return True
            Catch ex As Xml.XmlException
                document = New Xml.XmlDocument()
                Return False
            End Try
        End Function

        ' the document's text
        Public ReadOnly Property text() As String
            Get
                Return document.InnerText
            End Get
        End Property
    End Class

    Public Class DOMDocumentClass
        Inherits DOMDocument
    End Class

End Namespace
