' Stand-in for the Bullzip PDF Printer's COM settings object "Bullzip.PDFPrinterSettings": it keeps
' the settings it is given and writes them, as the real one does, into the printer's settings file
' (runonce.ini when asked for the run-once file, else settings.ini) under
' %APPDATA%\Bullzip\PDF Printer, in section [PDF Printer]. The printer consumes the run-once file
' when it prints and then deletes it; only the members the suite calls are here.
Imports System.IO
Imports System.Text

<System.Runtime.InteropServices.ProgId("Bullzip.PDFPrinterSettings")> _
Public Class PDFPrinterSettings

    Private ReadOnly m_cValues As New List(Of KeyValuePair(Of String, String))

    ''' <summary>The settings file the printer reads: runonce.ini for the next job only.</summary>
    Public Function GetSettingsFileName(ByVal runonce As Boolean) As String
        Dim strFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Bullzip", "PDF Printer")
        Return Path.Combine(strFolder, If(runonce, "runonce.ini", "settings.ini"))
    End Function

    Public Sub SetValue(ByVal name As String, ByVal value As String)
        m_cValues.RemoveAll(Function(kv) String.Equals(kv.Key, name, StringComparison.OrdinalIgnoreCase))
        m_cValues.Add(New KeyValuePair(Of String, String)(name, value))
    End Sub

    Public Sub WriteSettings(ByVal runonce As Boolean)
        Dim strFile As String = GetSettingsFileName(runonce)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        Dim sb As New StringBuilder()
        sb.AppendLine("[PDF Printer]")
        For Each kv In m_cValues
            sb.AppendLine(kv.Key & "=" & kv.Value)
        Next
        File.WriteAllText(strFile, sb.ToString(), Encoding.Default)
    End Sub

End Class
