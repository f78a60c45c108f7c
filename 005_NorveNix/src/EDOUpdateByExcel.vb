' An IronCAD extension data object that adds two shape context-menu entries. Command 100 opens
' every spreadsheet named in the element's parameter expressions; command 200 asks the active
' document to update its Excel-driven values. GetExcelFilesInParameters scans the element's
' parameters, takes the text between the first two double quotes of each expression containing
' "excel", and returns the distinct names, or Nothing when it finds none. In that case command 100
' removes this extension object from the element. OpenSpreadsheetFile launches only files with a
' known spreadsheet extension, and persistence keeps no data.
Imports System.Runtime.InteropServices
Imports interop
Imports interop.ICApiIronCAD
Imports NorveNix.IPROActivePart
Imports IPROGetICOpenDialogs
Imports System.IO

''' <summary>
''' The ProgId is the same string that OnMenuCommand passes to RemoveExtensionObject, so renaming
''' one means renaming the other.
''' </summary>
<Guid("C82C3B8E-0AB4-42FF-A289-2FBD072E61C0")> _
<ProgId("IPROActivePart.EDOUpdateByExcel")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class EDOUpdateByExcel
    Implements ICApiIronCAD.IZExtensionDataObject
    Implements ICApiIronCAD.IZEDOSelectionCallback
    Implements ICApiIronCAD.IZEDOInteractionCallback
    Implements ICApiIronCAD.IPersistStream

    Public ReadOnly Property Description() As String Implements ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Description = "EDO for NorveNix"
        End Get
    End Property

    Public ReadOnly Property Developer() As String Implements ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Developer = "Prirevo Srl"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Name = "EDOUpdateByExcel"
        End Get
    End Property

    Public Sub GetClassID(ByRef pClassID As Guid) Implements IPersistStream.GetClassID
    End Sub

    Public Sub GetSizeMax(ByRef pcbSize As _ULARGE_INTEGER) Implements IPersistStream.GetSizeMax
    End Sub

    Public Sub IsDirty() Implements IPersistStream.IsDirty
    End Sub

    Public Sub OnDeselect(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOSelectionCallback.OnDeselect
    End Sub

    Public Sub OnInitialized(piElement As IZElement) Implements IZExtensionDataObject.OnInitialized
    End Sub

    Public Sub OnLoadCompleted(piElement As IZElement) Implements IZExtensionDataObject.OnLoadCompleted
    End Sub

    Public Sub OnSelect(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOSelectionCallback.OnSelect
    End Sub

    Private Sub IPersist_GetClassID(<Out> ByRef pClassID As Guid) Implements IPersist.GetClassID
    End Sub

    Public Sub Load(pstm As IStream) Implements IPersistStream.Load
        Marshal.ReleaseComObject(pstm)
    End Sub

    Public Sub Save(pstm As IStream, fClearDirty As Integer) Implements IPersistStream.Save
        Marshal.ReleaseComObject(pstm)
    End Sub

    ''' <summary>
    ''' Both entries appear only for a whole-shape sub-selection. Their ids, 100 and 200, are the
    ''' cases handled in OnMenuCommand.
    ''' </summary>
    Public Sub OnPopupMenu(ByVal piElement As ICApiIronCAD.IZElement, ByVal lHWND As Long, ByVal lClientX As Integer, ByVal lClientY As Integer, ByVal eSelType As ICApiIronCAD.eZSubSelectionType, ByVal piMenu As ICApiIronCAD.ZMenu, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnPopupMenu, ICApiIronCAD.IZEDOInteractionCallback.OnPopupMenu
        If eSelType = eZSubSelectionType.Z_SELECT_SHAPE And eSelType <> eZSubSelectionType.Z_SELECT_CHILD_ATTACHMENTPT Then
            Dim menuitem As ICApiIronCAD.IZMenuEntry
            menuitem = piMenu.InsertMenuItem(-1, 100, ICApiIronCAD.eZMenuEntryType.Z_ENTRY_STRING)
            menuitem.Text = My.Resources.SN_OPENEXCELPARAMFILE
            menuitem.Description = My.Resources.SN_OPENEXCELPARAMFILE
            menuitem = piMenu.InsertMenuItem(-1, 200, ICApiIronCAD.eZMenuEntryType.Z_ENTRY_STRING)
            menuitem.Text = My.Resources.SN_UPDATEEXCELPARAMETERS
            menuitem.Description = My.Resources.SN_UPDATEEXCELPARAMETERS
        End If
    End Sub

    ''' <summary>
    ''' Every failure in command 100 is either shown per file or swallowed. Command 200 has no
    ''' handler, so its exceptions reach the caller.
    ''' </summary>
    Public Sub OnMenuCommand(ByVal piElement As ICApiIronCAD.IZElement, ByVal lCommandID As Integer) Implements ICApiIronCAD.IZEDOSelectionCallback.OnMenuCommand, ICApiIronCAD.IZEDOInteractionCallback.OnMenuCommand
        Select Case lCommandID
            Case 100
                ' open excel
                Dim ExcelFile(-1) As String
                Try
                    ' The array declared above is replaced by the scan result, which is Nothing
                    ' rather than empty when no parameter names a file. An exception from the scan
                    ' is silently dropped by the outer Catch.
                    ExcelFile = GetExcelFilesInParameters(piElement)
                    If Not ExcelFile Is Nothing Then
                        For i = 0 To ExcelFile.Length - 1
                            Dim strFileName As String
                            strFileName = ExcelFile(i)
                            ' Empty names are skipped; for example, excel(DRILLFILE,"") yields ""
                            ' from between its two quotes.
                            If strFileName <> "" Then
                                ' A missing file and a failed launch are each reported with their
                                ' own message, and the loop goes on with the next name.
                                If (File.Exists(strFileName)) Then
                                    Try
                                        OpenSpreadsheetFile(strFileName)
                                    Catch ex As Exception
                                        MessageBox.Show("Error starting MSExcel:" + vbCrLf + ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                Else
                                    MessageBox.Show("File Not Found !" + vbCrLf + strFileName, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        Next
                    Else
                        Try
                            Try
                                Dim cIZExtensibility As IZExtensibility
                                ' Reached only when no parameter names a spreadsheet; the element
                                ' is cast to IZExtensibility to detach this object. Any error
                                ' during removal is ignored.
                                cIZExtensibility = piElement
                                cIZExtensibility.RemoveExtensionObject("IPROActivePart.EDOUpdateByExcel", True)
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                Exit Select
            ' This command works on the application's active document, not on the document that
            ' owns piElement.
            Case 200
                Dim piZSceneDocUtility As ICApiIronCAD.IZSceneDocUtility
                piZSceneDocUtility = CType(piElement.Application.ActiveDoc, ICApiIronCAD.IZSceneDocUtility)
                piZSceneDocUtility.UpdateExcel()
                Exit Select
        End Select
    End Sub
    ''' <summary>
    ''' Returns distinct spreadsheet names in the order their parameters are met, or Nothing if none
    ''' are found, so callers must test for Nothing.
    ''' </summary>
    Private Function GetExcelFilesInParameters(ByVal cIZElement As ICApiIronCAD.IZElement) As String()
        Dim ExcelFiles() As String
        Dim pieZSceneElement As ICApiIronCAD.IZSceneElement
        pieZSceneElement = cIZElement
        Dim pParamMgr As ICApiIronCAD.IZParameterMgr
        pParamMgr = pieZSceneElement.ParameterMgr
        For i = 0 To pParamMgr.Count - 1
            Dim TZparam As ICApiIronCAD.IZParameter
            TZparam = pParamMgr.GetParameter(i)
            If TZparam.Expression <> "" Then
                ' Contains is case-sensitive, so only a lowercase "excel" in the expression is
                ' matched.
                If TZparam.Expression.Contains("excel") Then
                    'get the first occurence of char " after excel
                    Dim val1 As String
                    val1 = TZparam.Expression
                    'excel(DRILLFILE,"")
                    Dim FirstIndexOfChar As Integer
                    ' Chr(34) is the double quote. Because the test is > 0, a quote at index 0 is
                    ' treated the same as no quote at all.
                    FirstIndexOfChar = val1.IndexOf(Chr(34))
                    If FirstIndexOfChar > 0 Then
                        Dim SecondIndexOfChar As Integer
                        ' A second quote is searched only after the first. Without one, IndexOf
                        ' returns -1 and the parameter is skipped.
                        SecondIndexOfChar = val1.IndexOf(Chr(34), FirstIndexOfChar + 1)
                        If SecondIndexOfChar > 0 Then
                            Dim TZparam_ExcelFile As String
                            ' The length excludes both quotes. For excel(T,"a.xls"), the quotes
                            ' are at 8 and 14, so Substring(9, 5) gives "a.xls".
                            TZparam_ExcelFile = val1.Substring(FirstIndexOfChar + 1, SecondIndexOfChar - FirstIndexOfChar - 1)
                            If ExcelFiles Is Nothing Then
                                ' The first name found creates a one-element array.
                                ReDim Preserve ExcelFiles(0)
                                ExcelFiles(0) = TZparam_ExcelFile
                            Else
                                Dim TZparam_ExcelFile_wasAlreadyInserted As Boolean = False
                                ' This linear search skips a name that is already listed, so each
                                ' file is opened only once even if several parameters refer to it.
                                For i1 As Integer = 0 To ExcelFiles.Length - 1
                                    If ExcelFiles(i1) = TZparam_ExcelFile Then
                                        TZparam_ExcelFile_wasAlreadyInserted = True
                                        Exit For
                                    End If
                                Next
                                If TZparam_ExcelFile_wasAlreadyInserted = False Then
                                    ' ReDim to the current length adds one slot. With 2 names
                                    ' (upper bound 1), the new upper bound is 2 and the new name
                                    ' goes into index 2.
                                    ReDim Preserve ExcelFiles(ExcelFiles.Length)
                                    ExcelFiles(ExcelFiles.Length - 1) = TZparam_ExcelFile
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return ExcelFiles
    End Function
    ''' <summary>
    ''' Opens a spreadsheet file in the program associated with its extension; any other file is
    ''' refused with a message.
    ''' </summary>
    Friend Shared Sub OpenSpreadsheetFile(ByVal strFileName As String)
        ' GetExtension keeps the leading dot. Lowercasing first means ".XLSX" and ".xlsx" are both
        ' accepted.
        Dim ext As String = Path.GetExtension(strFileName).ToLowerInvariant()
        If ext = ".xls" OrElse ext = ".xlsx" OrElse ext = ".xlsm" OrElse ext = ".xlsb" OrElse ext = ".csv" Then
            Process.Start(strFileName)
        Else
            MessageBox.Show("Not a spreadsheet file:" + vbCrLf + strFileName, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Sizebox edits do not touch the spreadsheet links.
    ''' </summary>
    Public Sub OnPostUISizeboxEdit(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOInteractionCallback.OnPostUISizeboxEdit
    End Sub
End Class
