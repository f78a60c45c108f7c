' Part of the IronCAD stand-in (see Program.vb): finds and creates the add-ins' classes. There is no
' COM here: the suite's assemblies are loaded from the folder of IronCAD.exe (bin/), and a class is
' found by its ProgId attribute, its Guid attribute or its full name, as Mono's CreateObject does.
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module AddinLoader

    Private s_loaded As Boolean

    ''' <summary>Loads every managed assembly beside IronCAD.exe (native files there are skipped).</summary>
    Public Sub LoadSuiteAssemblies()
        If s_loaded Then Return
        s_loaded = True
        Dim dir As String = Program.ProgramFolder()
        Dim own As String = IO.Path.GetFullPath(GetType(AddinLoader).Assembly.Location.Replace("\"c, "/"c))
        For Each f In IO.Directory.GetFiles(dir).Where(Function(x) x.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) OrElse x.EndsWith(".exe", StringComparison.OrdinalIgnoreCase)).OrderBy(Function(x) x)
            If String.Equals(IO.Path.GetFullPath(f), own, StringComparison.OrdinalIgnoreCase) Then Continue For
            Try
                AssemblyName.GetAssemblyName(f)
            Catch
                Continue For
            End Try
            Try
                Assembly.LoadFrom(f)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>The class with this ProgId, {Guid} or full name in a loaded assembly, or Nothing.</summary>
    Public Function FindClass(id As String) As Type
        Dim g As Guid
        Dim isGuid As Boolean = Guid.TryParse(id, g)
        For Each a In AppDomain.CurrentDomain.GetAssemblies()
            If a.IsDynamic Then Continue For
            Dim types() As Type
            Try
                types = a.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            Catch
                Continue For
            End Try
            For Each t In types
                If Not t.IsClass OrElse t.IsAbstract Then Continue For
                Dim p As ProgIdAttribute = t.GetCustomAttribute(Of ProgIdAttribute)()
                If p IsNot Nothing AndAlso String.Equals(p.Value, id, StringComparison.OrdinalIgnoreCase) Then Return t
                If isGuid Then
                    Dim ga As GuidAttribute = t.GetCustomAttribute(Of GuidAttribute)()
                    If ga IsNot Nothing AndAlso Guid.Parse(ga.Value) = g Then Return t
                ElseIf String.Equals(t.FullName, id, StringComparison.OrdinalIgnoreCase) Then
                    Return t
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>A new object of the class with this ProgId (or {Guid}); an error when there is none.</summary>
    Public Function CreateAddinObject(id As String) As Object
        LoadSuiteAssemblies()
        Dim t As Type = FindClass(id)
        If t Is Nothing Then Throw New ArgumentException("no class with ProgId or Guid " & id & " in the loaded assemblies")
        Return Activator.CreateInstance(t)
    End Function

    ''' <summary>
    ''' The registered add-in servers: the subkeys of HKCU Software\IronCAD\IRONCAD ver\Applications
    ''' whose LoadOnStartup is 1, each naming its class by a ProgID (or CLSID) value.
    ''' </summary>
    Public Function RegisteredServers(apiVersion As String) As List(Of String)
        Dim l As New List(Of String)
        Dim ver As String = CInt(Val(apiVersion)) & ".0"
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\IronCAD\IRONCAD " & ver & "\Applications")
            If k Is Nothing Then Return l
            For Each n In k.GetSubKeyNames()
                Using s As Microsoft.Win32.RegistryKey = k.OpenSubKey(n)
                    If s Is Nothing OrElse CInt(If(s.GetValue("LoadOnStartup"), 0)) <> 1 Then Continue For
                    Dim id As String = CStr(If(s.GetValue("ProgID"), s.GetValue("CLSID")))
                    If Not String.IsNullOrEmpty(id) Then l.Add(id)
                End Using
            Next
        End Using
        Return l
    End Function

End Module
