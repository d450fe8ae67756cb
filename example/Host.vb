' Plays Outlook's part for the add-in: loads it, clicks its Sync button once, shuts down.
Module Host

    ''' <summary>
    ''' Execute raises the button's Click event, so the add-in's sync handler runs as it would after
    ''' a user's click.
    ''' </summary>
    <STAThread()> _
    Sub Main()
        ' The interface takes this array ByRef on every call; the host has nothing to put in it,
        ' so it stays empty.
        Dim custom As System.Array = New Object() {}
        Dim app As Outlook.Application = CreateObject("Outlook.Application")
        Dim addIn As New MimeTra.Connect()
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addIn.OnStartupComplete(custom)

        Dim toolbar As Microsoft.Office.Core.CommandBar = app.ActiveExplorer().CommandBars.Item("NorbeLio")
        If toolbar Is Nothing Then
            Console.WriteLine("No NorbeLio toolbar")
        Else
            Dim button As Microsoft.Office.Core.CommandBarButton = toolbar.FindControl(Tag:="cmdSyncUpTag")
            Console.WriteLine("Toolbar: " & toolbar.Name & ", button: " & button.Caption)
            button.Execute()
        End If

        ' Shutdown follows Outlook's order: OnBeginShutdown, then OnDisconnection.
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

End Module
