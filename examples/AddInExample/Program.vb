Imports Extensibility

''' <summary>
''' Does Office's part for the add-in: creates it by its ProgId and calls its lifecycle.
''' </summary>
Module Program
    Sub Main()
        Dim custom As Array = New Object() {}
        Dim addIn As IDTExtensibility2 = CType(CreateObject("KhmerLexicon.Connect"), IDTExtensibility2)
        Console.WriteLine("Created {0}", addIn.GetType().FullName)
        addIn.OnConnection(New Object(), ext_ConnectMode.ext_cm_Startup, addIn, custom)
        Console.WriteLine("OnConnection")
        addIn.OnStartupComplete(custom)
        Console.WriteLine("OnStartupComplete")
        addIn.OnBeginShutdown(custom)
        Console.WriteLine("OnBeginShutdown")
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Console.WriteLine("OnDisconnection")
    End Sub
End Module
