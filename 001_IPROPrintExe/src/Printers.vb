' Looks up one printer by name with a WMI query on the root\CIMV2 namespace and maps its
' WorkOffline flag or PrinterState number onto PrinterStates, returning Unknown when no printer
' name matches or the state can't be converted.
Imports System.Management

Public NotInheritable Class Printers
    ''' <summary>
    ''' Members are compared against the raw PrinterState number, so a number with no named member
    ''' still casts through unchanged.
    ''' </summary>
    Public Enum PrinterStates
        Online = 0
        LidOpen = 4194432
        OutOfPaper = 144
        OutOfPaperLidOpen = 4194448
        Printing = 1024
        Initializing = 32768
        ManualFeedInProgress = 160
        Offline = 4096
        Unknown = -1
    End Enum

    Public Shared Function GetPrinterStatus(ByVal printerName As String) As PrinterStates
        Dim connex As New ConnectionOptions()
        Dim scope As New ManagementScope("\root\CIMV2", connex)
        ' Escapes backslashes and quotes so the name fits inside the double-quoted WQL literal,
        ' e.g. \\srv\P1 becomes \\\\srv\\P1; a null name becomes empty.
        Dim safeName As String = If(printerName, "").Replace("\", "\\").Replace("""", "\""")
        Dim query As New ObjectQuery("SELECT * FROM Win32_Printer WHERE Name = """ & safeName & """")
        GetPrinterStatus = PrinterStates.Unknown
        Using searcher As New ManagementObjectSearcher(scope, query)
        Using searchCollection As ManagementObjectCollection = searcher.Get()
        For Each obj As ManagementObject In searchCollection
            Using obj
            If CStr(obj("Name")).Equals(printerName, StringComparison.OrdinalIgnoreCase) Then
                ' WorkOffline wins over PrinterState. If no name matches, the result stays Unknown.
                If CBool(obj("WorkOffline")) = True Then
                    GetPrinterStatus = PrinterStates.Offline

                Else
                    Try
                        ' A value that fails conversion lands in the catch and yields Unknown.
                        GetPrinterStatus = CType(CInt(obj("PrinterState")), PrinterStates)

                    Catch e As Exception
                        GetPrinterStatus = PrinterStates.Unknown

                    End Try

                End If
                ' Only the first matching printer is used.
                Exit For

            End If
            End Using

        Next obj
        End Using
        End Using

    End Function

End Class
