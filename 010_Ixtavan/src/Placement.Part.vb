Imports System.Runtime.InteropServices

''' <summary>What makes the shared Placement (also linked by 026) the retaining rings' drop: its class identity.</summary>
<Guid("85317382-CC1F-11D4-8595-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgIdAttribute("Ixtavan.Placement")> _
Partial Public Class Placement

End Class
