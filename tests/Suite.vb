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

    ''' <summary>
    ''' The suite's key, opened with the spelling the code under test uses: Mono keeps the values of
    ''' each spelling apart within a process.
    ''' </summary>
    Friend Function SuiteKey(Optional ByVal strSpelling As String = "Software\Prirevo\IronPROXT") As RegistryKey
        Return Registry.CurrentUser.CreateSubKey(strSpelling)
    End Function

End Module
