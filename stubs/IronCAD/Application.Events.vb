' Part of the IronCAD stand-in (see Program.vb): the application's document events.
Partial Public Class HostApp

    Public Sub RaiseDocumentCreated(d As HostDoc)
    End Sub

    Public Sub RaiseDocumentOpened(d As HostDoc)
    End Sub

    Public Sub RaiseDocumentWithFrameOpened(d As HostDoc)
    End Sub

    Public Sub RaiseDocumentPreClose(d As HostDoc)
    End Sub

    Public Sub RaiseDocumentClosed(d As HostDoc)
    End Sub

    Public Sub RaiseAppDestroy()
    End Sub

End Class

Partial Public Class HostApp

    ''' <summary>Calls InitSelf of an add-in server with a site on this application.</summary>
    Public Sub InitServer(server As Object)
        Throw New NotSupportedException("add-in servers need the interop declarations")
    End Sub

    ''' <summary>Clicks a toolbar command an add-in registered, by its name.</summary>
    Public Sub ClickCommand(name As String)
        Throw New ArgumentException("no command " & name)
    End Sub

End Class
