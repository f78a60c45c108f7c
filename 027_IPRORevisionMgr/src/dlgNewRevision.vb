''' <summary>The data of one revision: IPRORevisionMgr fills it, and reads it back on OK.</summary>
Public Class dlgNewRevision
End Class
