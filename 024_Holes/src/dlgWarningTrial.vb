''' <summary>The trial warning the counterbore edit creates (and does not show).</summary>
Public Class dlgWarningTrial
    Inherits System.Windows.Forms.Form
End Class
