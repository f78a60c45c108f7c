Imports IPROGetICOpenDialogs
Imports Xunit

Public Class OpenDialogsTests

    <Fact>
    Public Sub ToolsRunWhenNoOtherDialogIsOpen()
        ' The check must find no dialog open in the test process both with EnableMultiDialogs set
        ' and after it is deleted.
        Dim key = SuiteKey("Software\Prirevo\IronPROXT\")
        key.SetValue("EnableMultiDialogs", 1)
        Assert.True(New GetICOpenWindows().AreAllDialogsClosed(Process.GetCurrentProcess().Id))

        key.DeleteValue("EnableMultiDialogs", False)
        Assert.True(New GetICOpenWindows().AreAllDialogsClosed(Process.GetCurrentProcess().Id))
    End Sub

End Class
