Imports System.IO
Imports Microsoft.Win32

''' <summary>Where the suite lies and the registry values its installers write, for every test.</summary>
Friend Module Suite

    Friend ReadOnly Property RepoRoot As String
        Get
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(folder, "Suite.sln"))
                folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
            Loop
            Return folder
        End Get
    End Property

    Friend Function SuiteKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT")
    End Function

End Module
