' Stand-in for WMI (System.Management), whose searcher Mono does not implement: a query lists
' the processes running on this machine, each with its executable's path as WMI's MOF text gives it.
Namespace System.Management

    Public Enum TextFormat
        Mof
    End Enum

    Public Class ManagementObjectSearcher
        Public Sub New(ByVal queryString As String)
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim found As New List(Of ManagementObject)
            For Each process In Diagnostics.Process.GetProcesses()
                found.Add(New ManagementObject(process))
            Next
            Return found
        End Function
    End Class

    Public Class ManagementObject
        Private process As Diagnostics.Process

        Friend Sub New(ByVal runningProcess As Diagnostics.Process)
            process = runningProcess
        End Sub

        Public Function GetText(ByVal format As TextFormat) As String
            Dim text As String = "instance of Win32_Process" & vbCrLf & "{" & vbCrLf & _
                "    ProcessId = " & process.Id & ";" & vbCrLf
            Try
                text &= "    ExecutablePath = """ & process.MainModule.FileName & """;" & vbCrLf
            Catch ex As Exception
                ' WMI leaves out a path that it may not read
            End Try
            Return text & "};" & vbCrLf
        End Function
    End Class

End Namespace
