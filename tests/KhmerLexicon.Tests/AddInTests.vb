Imports System.Reflection
Imports Extensibility
Imports Xunit

Public Class AddInTests
    <Fact>
    Public Sub OfficeFindsTheAddInByItsProgIdAndRunsItsLifecycle()
        Dim custom As Array = New Object() {}
        Dim application As New Object()
        ' CreateObject finds the class by its registered ProgId, as Office does, so the cast shows
        ' the registration leads to this add-in.
        Dim addIn As IDTExtensibility2 = CType(CreateObject("KhmerLexicon.Connect"), IDTExtensibility2)
        Assert.IsType(Of KhmerLexicon.Connect)(addIn)
        addIn.OnConnection(application, ext_ConnectMode.ext_cm_Startup, addIn, custom)
        ' The add-in keeps the host and itself in private fields, read here by reflection to show
        ' that OnConnection stored both.
        Dim kept = Function(name As String) GetType(KhmerLexicon.Connect).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(addIn)
        Assert.Same(application, kept("applicationObject"))
        Assert.Same(addIn, kept("addInInstance"))
        ' The later lifecycle calls have nothing to assert; the test fails only if one of them
        ' throws.
        addIn.OnStartupComplete(custom)
        addIn.OnAddInsUpdate(custom)
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub
End Class
