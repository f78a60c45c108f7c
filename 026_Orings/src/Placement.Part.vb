Imports System.Runtime.InteropServices

''' <summary>What makes 010's Placement (linked) the O-rings' drop: its class identity and the drop the catalogue names.</summary>
<Guid("85317382-CC1F-11D4-8595-00E08110F026"), _
ClassInterface(ClassInterfaceType.None), _
ProgIdAttribute("Orings.Placement")> _
Partial Public Class Placement

    Public Sub OnDragDropCreateOring(ByVal pDragDropHook As Object)
        OnDragDropCreateSeeger(pDragDropHook)
    End Sub

End Class
