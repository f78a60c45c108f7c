Partial Public Class dlgAssembly
    Inherits System.Windows.Forms.Form

End Class
