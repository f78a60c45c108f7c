Imports System.IO
Imports Microsoft.Win32
Imports IPROSetICExtensions
Imports Xunit

Public Class SetICExtensionsTests

    <Fact>
    Public Sub AssociatesEveryShippedExtensionWithTheProgram()
        SuiteKey("Software\\Prirevo\\IronPROXT\\").SetValue("PrefsDir", Path.Combine(RepoRoot, "Prefs"))

        ' Given a program path, main returns 0.
        Assert.Equal(0, IPROSetICExt.main({"/opt/viewer"}))

        For Each ext In {".ics", ".icd", ".icc"}
            ' GetValue("") reads each extension key's default value, the class name whose open
            ' command is then checked.
            Dim className As String = Registry.ClassesRoot.OpenSubKey(ext).GetValue("")
            Dim command = Registry.ClassesRoot.OpenSubKey(className & "\Shell\Open\Command").GetValue("")
            ' Both the program and %1 are quoted, so paths containing spaces stay whole.
            Assert.Equal("""/opt/viewer"" ""%1""", command)
        Next
    End Sub

    <Fact>
    Public Sub FailsWithoutAProgram()
        ' With no arguments, main returns -1.
        Assert.Equal(-1, IPROSetICExt.main(New String() {}))
    End Sub

End Class
