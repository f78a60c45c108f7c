''' <summary>
''' Declares a public class that adds no fields, methods or event handlers of its own.
''' </summary>
Public Class dlgICMechSplash

End Class
