' Associates each file extension in a preferences list with a given program through the registry,
' for use as a command-line tool. main passes its first argument to SetAssociation, which reads
' the extension list via ReadICExtensions and GetPrefsFolder. For each extension it clears the
' per-user Explorer override keys, maps the extension to a class with SetRegisterExtension, and
' points that class's open command at the program with SetAssociationToApplication. Errors are
' shown in message boxes, and the exit code reports overall success.
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32

Module IPROSetICExt

    Public Declare Sub SHChangeNotify Lib "shell32.dll" Alias "SHChangeNotify" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)

    <STAThread()>
    Function main(cmdArgs() As String) As Integer

        ' The exit code stays -1 when no argument is given or SetAssociation fails; it is 0
        ' otherwise.
        Dim intResult As Integer = -1

        If (cmdArgs.Length > 0) Then

            Dim bSetAssociation As Boolean = SetAssociation(cmdArgs(0))

            ' NOP as this is a command line Function
            If (bSetAssociation) Then

                intResult = 0

            Else
                ' NOP as this is a command line Function
            End If

        Else
            ' NOP as this is a command line Function
        End If

        Return intResult

    End Function

    ''' <summary>
    ''' Returns True once the loop finishes, even if some extensions failed. Those failures only
    ''' produce a message box. False comes only from an exception, which stops the remaining
    ''' extensions.
    ''' </summary>
    Private Function SetAssociation(ByVal strApplication As String) As Boolean

        Dim bReturnValue As Boolean = False

        Dim lstExtList() As String = ReadICExtensions()

        Try
            For lstExtIndex As Integer = 0 To lstExtList.Length - 1 Step 1

                Dim lstExt As String = lstExtList(lstExtIndex)

                'Delete second level key

                ' Reset Windows choice
                Dim mykey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\FileExts\\" & lstExt, True)
                Dim myexpl As String
                If Not mykey Is Nothing Then
                    For Each myexpl In mykey.GetSubKeyNames()
                        mykey.DeleteSubKey(myexpl)
                    Next
                    mykey.Close()
                    My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\FileExts\\" & lstExt, False)
                End If

                Dim strClassName As String = SetRegisterExtension(lstExt)

                ' An empty class name means SetRegisterExtension already reported its own error.
                ' The association step is skipped for it through OrElse.
                If (strClassName = "" OrElse Not SetAssociationToApplication(strClassName, strApplication)) Then

                    MessageBox.Show("Failed association to " & strApplication, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            Next

            bReturnValue = True

        Catch exp As Exception

            MessageBox.Show("Error in SetAssociation for : " & strApplication & vbCrLf & exp.Message, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return (bReturnValue)

    End Function

    ''' <summary>
    ''' The parameters are untyped, so they arrive as Object and are joined as strings. The open
    ''' command becomes the quoted program followed by a quoted %1. For example, C:\X\a.exe gives
    ''' "C:\X\a.exe" "%1". Every path sets True unless an exception occurs.
    ''' </summary>
    Private Function SetAssociationToApplication(ByVal strClassName, ByVal strProgram) As Boolean

        Dim bReturnValue As Boolean

        Try

            Dim mykey As RegistryKey
            mykey = My.Computer.Registry.ClassesRoot.OpenSubKey(strClassName, True)

            ' A missing class key is created with its default value equal to its own name before
            ' the command subkey is written.
            If mykey Is Nothing Then
                mykey = Registry.ClassesRoot.CreateSubKey(strClassName)
                mykey.SetValue("", strClassName)
                Dim cmd As RegistryKey = Registry.ClassesRoot.CreateSubKey(strClassName & "\Shell\Open\Command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                cmd.SetValue("", """" & strProgram & """ ""%1""")
                cmd.Close()
                bReturnValue = True
            Else
                Dim SubKey As RegistryKey = mykey.OpenSubKey("Shell\Open\Command", True)
                If Not SubKey Is Nothing Then
                    SubKey.SetValue("", """" & strProgram & """ ""%1""")
                    SubKey.Close()
                    bReturnValue = True
                Else
                    SubKey = mykey.CreateSubKey("Shell\Open\Command", RegistryKeyPermissionCheck.ReadWriteSubTree)
                    SubKey.SetValue("", """" & strProgram & """ ""%1""")
                    SubKey.Close()
                    bReturnValue = True
                End If
            End If
            mykey.Close()

            ' The 0x8000000 event is the shell's association-changed notice, so Explorer refreshes
            ' icons and handlers without a restart.
            SHChangeNotify(&H8000000, 0, 0, 0)

        Catch exp As Exception

            bReturnValue = False

        End Try

        Return (bReturnValue)

    End Function

    ''' <summary>
    ''' Returns the class name the extension now maps to, or an empty string after a reported error.
    ''' </summary>
    Private Function SetRegisterExtension(ByVal strExt As String) As String

        Dim strClassName As String = ""

        Try

            ' Set the Ext
            Dim mykey As RegistryKey
            Dim strOldValue As String = ""
            mykey = My.Computer.Registry.ClassesRoot.OpenSubKey(strExt)

            If Not mykey Is Nothing Then
                ' A missing default value leaves Nothing here. VB's string = treats Nothing as
                ' equal to "", so the next test still takes the overwrite branch.
                strOldValue = mykey.GetValue("")
                mykey.Close()
            End If

            ' The existing class is kept only if it matches one of three names, compared in lower
            ' case. Any other value, for example txtfile, is replaced by the fixed class name.
            If ((strOldValue = "") OrElse ((strOldValue.ToLower() <> "ironcad.drawing") And (strOldValue.ToLower() <> "ironcad.scene") And (strOldValue.ToLower() <> "caxadraft.document"))) Then
                strClassName = "IronCAD_File"
                mykey = My.Computer.Registry.ClassesRoot.CreateSubKey(strExt, RegistryKeyPermissionCheck.ReadWriteSubTree)
                mykey.SetValue("", strClassName)
                mykey.Close()
            Else
                strClassName = strOldValue
            End If

            Return (strClassName)

        Catch exp As Exception
            MessageBox.Show("Error in SetRegisterExtension for : " & strExt & vbCrLf & exp.Message, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

    End Function

#Region "Extensions storage"

    ''' <summary>
    ''' Returns Nothing when the file does not exist.
    ''' </summary>
    Private Function ReadICExtensions() As String()

        Dim lstExtList() As String = Nothing

        ' The file sits in the preferences folder. It holds one extension per line.
        Dim strFilename As String = GetPrefsFolder() & "\" & "ICExtensions.dat"

        If My.Computer.FileSystem.FileExists(strFilename) Then

            Try

                Dim myFileReader As StreamReader
                myFileReader = New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim strFileLine As String
                Dim intCounter As Integer = 0

                Do

                    strFileLine = myFileReader.ReadLine()

                    If (Not strFileLine Is Nothing) Then
                        ' A blank line ends the list, so entries after it are ignored.
                        If (strFileLine = "") Then
                            Exit Do
                        End If

                        ' Lines starting with # are skipped. The array grows by one element per
                        ' kept line. For the lines .a, #x, .b, blank, .c, the result is {.a, .b}.
                        If (Not strFileLine.StartsWith("#")) Then
                            ReDim Preserve lstExtList(intCounter)
                            lstExtList(intCounter) = strFileLine
                            intCounter += 1
                        End If
                    End If

                Loop While Not strFileLine Is Nothing

                myFileReader.Close()

            Catch exp As Exception

                MessageBox.Show(exp.ToString, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End If

        Return lstExtList

    End Function

    Private Function GetPrefsFolder() As String

        Dim strPrefsDir As String = ""

        ' Get the registry key to setup the preference Directory

        Dim mykey As RegistryKey
        ' The folder comes from the PrefsDir value under the product's per-user registry key.
        mykey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If Not mykey Is Nothing Then
            strPrefsDir = mykey.GetValue("PrefsDir")
            ' A %APPDATA% token is expanded to the current user's roaming application data folder.
            If strPrefsDir IsNot Nothing AndAlso strPrefsDir.Contains(("%APPDATA%")) Then
                Dim strAppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                strPrefsDir = strPrefsDir.Replace("%APPDATA%", strAppData)
            End If
        End If


        ' A missing key or an empty value falls back to a fixed folder on the C drive.
        If strPrefsDir = "" Then
            strPrefsDir = "C:\IronPROXT\Prefs"
        End If

        Return strPrefsDir

    End Function

#End Region

    ''' <summary>
    ''' Sets the current thread's UI culture from the Language value in the same per-user key. An
    ''' empty or missing value leaves the culture unchanged. An invalid culture name throws, and the
    ''' empty Catch discards that exception.
    ''' </summary>
    Public Sub setActiveLanguage()

        Dim language As String = ""

        Try

            Dim mykey As RegistryKey
            mykey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If Not mykey Is Nothing Then
                language = mykey.GetValue("Language")
            End If

            If language <> "" Then
                Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(language)
            End If

        Catch exp As Exception

        End Try

    End Sub

End Module
