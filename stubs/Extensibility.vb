' Stand-in for the Extensibility type library (the add-in interface that Outlook calls).
' Only the members that MimeTra and its example host use.
Namespace Extensibility

    Public Enum ext_ConnectMode
        ext_cm_Startup
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown
    End Enum

    Public Interface IDTExtensibility2
        Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array)
        Sub OnAddInsUpdate(ByRef custom As System.Array)
        Sub OnStartupComplete(ByRef custom As System.Array)
        Sub OnBeginShutdown(ByRef custom As System.Array)
    End Interface

End Namespace
