Option Strict On
Option Explicit On

Namespace My

    ''' <summary>The program starts its main form, the 3D export manager.</summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' 008 starts the program as <application folder>\Bin\IPROExportExe.exe: Mono then takes
            ' the folder before the first backslash for the program's, so the assemblies beside it
            ' are looked up here.
            AddHandler Global.System.AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveBeside
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Private Shared Function ResolveBeside(ByVal sender As Object, ByVal e As Global.System.ResolveEventArgs) As Global.System.Reflection.Assembly
            Dim strFolder As String = Global.System.IO.Path.GetDirectoryName(GetType(MyApplication).Assembly.Location.Replace("\"c, "/"c))
            Dim strFile As String = Global.System.IO.Path.Combine(strFolder, New Global.System.Reflection.AssemblyName(e.Name).Name & ".dll")
            If Global.System.IO.File.Exists(strFile) Then Return Global.System.Reflection.Assembly.LoadFrom(strFile)
            Return Nothing
        End Function

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CalraVia.dlgExport3D
        End Sub
    End Class
End Namespace
