' Handles a drop onto a part in IronCAD and links its parameters to cells of an Excel workbook. It
' finds the host application, checks the licence, then picks the target part and an Excel file and
' shows the link dialog. The chosen element and file path are kept in the two fields. The dialog
' gets a reference to this object and calls CreateParameterOnElement and EvaluateParameterName
' against that element. After the dialog returns OK, an extension object is attached to the same
' element.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports GARSAVIKLic = IPROMain.IPROLic
Imports IPROMain.IPROLic.LicenseAddinType
Imports interop.ICApiIronCAD

<Guid("BDE74E7F-3D98-46E4-9D52-1830C54F4F5D"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("NorveNix.GARSAVIKAddExcelParams")> _
Public Class GARSAVIKAddExcelParams

#Region "Klassen-Variablen"

    ''' <summary>
    ''' Set by AddExcelParameters; CreateParameterOnElement and AddEDOToElement read it, so they
    ''' rely on a drop having set it first.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' Path from the file dialog; an empty string means the user cancelled and the drop is
    ''' abandoned.
    ''' </summary>
    Private m_strExcelFile As String

#End Region
    ''' <summary>
    ''' AddExcelParameters runs only if a licence check passes; otherwise the drop does nothing and
    ''' shows no message.
    ''' </summary>
    Public Sub OnDragDropAddExcelParametersToElement(ByVal pDragDropHook As Object)

        Dim cGARSAVIKLic As New GARSAVIKLic
        Dim iRet As Long = 0
        Dim iWK As Long = 0
        Dim bIsLicensed As Boolean = False
        Dim cApp As IZBaseApp = Nothing
        ' The hook's application is late-bound, so ZIronCADApp is tried first and ZInovateApp
        ' second, each in its own Try so a host without one falls through; cApp can still end up
        ' Nothing.
        Dim oTempApp As Object = pDragDropHook.application
        Try
            cApp = oTempApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If cApp Is Nothing Then cApp = oTempApp.ZInovateApp
        Catch ex As Exception

        End Try
        If cGARSAVIKLic.IsIronCADAddinVersion = True Then
            'Mit internem Lizenzmanager ------------------------------------------------------------------------------------------------------------------
            cGARSAVIKLic.SilentMode = False
            ' Only LicPROXT and LicOEM enable the feature; any other result blocks the drop.
            Select Case cGARSAVIKLic.VerifyIronCADAddInLicense(cApp)
                Case LicPROXT, LicOEM
                    'Als OEM oder PROXT - Keine Einschränkung!
                    bIsLicensed = True
                Case Else
                    bIsLicensed = False
            End Select
        Else
            'Ohne internen Lizenzmanager ----------------------------------------------------------------------------------------------------------------
            cGARSAVIKLic.SilentMode = True
            ' iWK is passed to verifyLicense along with the licence file in the application
            ' folder, and the check passes only when iRet minus iWK equals the fixed constant
            ' below.
            iRet = cGARSAVIKLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", iWK)
            If ((iRet - iWK) <> 15061985) Then
                bIsLicensed = False
            Else
                bIsLicensed = True
            End If
        End If

        cGARSAVIKLic = Nothing
        If bIsLicensed Then AddExcelParameters(pDragDropHook, cApp)
    End Sub

    ''' <summary>What the drop does once the licence is found: the selected or hit part, an Excel file, the link dialog.</summary>
    Friend Sub AddExcelParameters(ByVal pDragDropHook As Object, ByVal cApp As IZBaseApp)

            Dim typShape As Object = Nothing
            ' An existing selection of this item type wins over the part under the cursor, and
            ' only its first entry is used, since the collection index starts at 1.
            If pDragDropHook.Page.SelectedItems(CType(32, IronCADCOMInterop.EyeSelectedItemsTypes)).Count > 0 Then
                typShape = pDragDropHook.Page.SelectedItems(CType(32, IronCADCOMInterop.EyeSelectedItemsTypes)).item(1)
            Else
                If pDragDropHook.ShapePath.Count > 0 Then
                    ' Used only when the drop landed on something, i.e. the shape path is not
                    ' empty.
                    typShape = pDragDropHook.HitElement.Part(True)
                End If
            End If

            ' Each failure jumps to the end with no message, so the user sees nothing happen.
            If typShape Is Nothing Then GoTo Exit_Sub
            m_cIZElement = Utils.XFormTShapeToIZElement(cApp.ActiveDoc, typShape)
            If m_cIZElement Is Nothing Then GoTo Exit_Sub

            m_strExcelFile = SelectFileExcelToImport()
            If m_strExcelFile = "" Then GoTo Exit_Sub     'Nothing selected -> abort

            ' The wait cursor is set before the dialog opens and is not reset in this method.
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            Dim dlgParams As New dlgAddExcelParams : With dlgParams
                .ExcelFileName = m_strExcelFile
                ' Passing Me lets the dialog call back into this object, which holds the chosen
                ' element.
                .GARSAVIKAddExcelParams = Me
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    AddEDOToElement()
                End If
            End With


Exit_Sub:

    End Sub

    ''' <summary>
    ''' Reuses the named parameter or creates it, then sets an excel() expression. Returns True only
    ''' when the expression reads back non-empty; it returns False on any exception and also when
    ''' the name is empty or blank.
    ''' </summary>
    Public Function CreateParameterOnElement(ByVal strFile As String, ByVal strSheetName As String, ByVal strParamName As String, ByVal strCellRef As String, ByVal strUnit As String) As Boolean

        Try
            Dim cZSceneElem As IZSceneElement = m_cIZElement
            Dim cZParamMgr As IZParameterMgr = cZSceneElem.ParameterMgr
            Dim intParamType As Integer = 1
            Dim strFormula As String
            Dim strExpressionPrefix = " * 0.001"        'for Scale Parameters: 1 mm=0.001 m or 1 deg = PI()/180 rad

            ' check params
            If strParamName = "" Then Exit Function
            strParamName = strParamName.Trim()
            If strParamName = "" Then Exit Function

            ' Example: unit "cm", sheet "Sheet1", cell "B2" gives excel("file","Sheet1","B2") *
            ' 0.01. Units that are unknown or empty keep the mm factor 0.001.
            If strUnit <> "" Then
                Select Case strUnit
                    Case "mm"
                        strExpressionPrefix = " * 0.001"
                    Case "cm"
                        strExpressionPrefix = " * 0.01"
                    Case "dm"
                        strExpressionPrefix = " * 0.1"
                    Case "m"
                        strExpressionPrefix = ""
                    Case "in"
                        strExpressionPrefix = " * 0.0254"
                    Case Else
                        strExpressionPrefix = " * 0.001"
                End Select
                ' This test comes after the Select, so a "Deg..." unit first falls into Case Else
                ' and is then overridden here with type 2 and a degree-to-radian factor.
                If strUnit.StartsWith("Deg", StringComparison.CurrentCultureIgnoreCase) Then
                    intParamType = 2 ' converted to Radiants
                    strExpressionPrefix = " * PI() / 180"
                End If
            End If

            Dim zParamElement As IZParameter = Nothing
            Try
                ' A failed lookup is swallowed so that a missing name leads to a new parameter.
                zParamElement = cZParamMgr.GetParameterByName(strParamName)
            Catch ex As Exception

            End Try
            If zParamElement Is Nothing Then
                ' Only a new parameter gets intParamType; an existing one keeps its type and just
                ' has its expression replaced.
                zParamElement = cZParamMgr.CreateParameter(intParamType, strParamName, 0)
            End If

            'Expression must not generate a parameter cycle.
            strFormula = "excel(""" & strFile & """,""" & strSheetName & """,""" & strCellRef & """)" & strExpressionPrefix

            zParamElement.Expression = strFormula
            If zParamElement.Expression <> "" Then
                CreateParameterOnElement = True
            End If

        Catch ex As Exception
            CreateParameterOnElement = False
        End Try

    End Function

    ''' <summary>
    ''' Example: "Len1" passes, "1Len" fails because Val gives 1, and "a b" fails on the blank. The
    ''' trimmed name is checked but not returned to the caller.
    ''' </summary>
    Public Function EvaluateParameterName(ByVal strName As String) As Boolean

        strName = strName.Trim()

        ' Mustn't start with a number
        If Val(strName) > 0 OrElse strName.StartsWith("0", StringComparison.Ordinal) Then
            Return False
        End If

        ' only certain chars allowed. Check for them
        ' no blanks or separation chars allowed
        If strName.IndexOfAny(CType(" _()£$%&=^*@#°§:*?/\+-*|<>""", Char())) <> -1 Then
            Return False
        End If

        Dim bAllOK As Boolean = True
        Dim i As Integer
        Dim lngNo As Integer
        ' This loop alone restricts names to ASCII letters and digits, so accented letters fail
        ' here even though they are not in the list above.
        For i = 0 To strName.Length - 1
            lngNo = Asc(strName.Chars(i))
            If lngNo >= 48 And lngNo <= 57 Then
                Continue For                'zahl ok, schleife weiter
            End If
            If lngNo >= 65 And lngNo <= 90 Then
                Continue For           'großbuchstabe ok, schleife weiter
            End If
            If lngNo >= 97 And lngNo <= 122 Then
                Continue For        'kleinbuchstabe ok, schleife weiter
            End If
            bAllOK = False
            Exit For
        Next i

        Return bAllOK

    End Function

    Private Sub SaveElementAttribute()
        Try
            Dim cZAttr As IZAttributeSet
            ' Records the workbook path on the element under a named attribute set; any error is
            ' swallowed.
            cZAttr = m_cIZElement.AttributeMgr.CreateAttributeSet("GARSAVIKActivePart_UpdateByExcel")
            cZAttr.Add("ExcelFile", m_strExcelFile, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddEDOToElement()
        Try
            Dim cZExt As IZExtensibility = m_cIZElement
            ' The extension object is added by its ProgID; a failure is swallowed, so the caller
            ' cannot tell whether it was attached.
            cZExt.AddExtensionObject("IPROActivePart.EDOUpdateByExcel", True)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string on cancel or error. The only caller passes no
    ''' suggested file, so the dialog restores the previous directory.
    ''' </summary>
    Private Function SelectFileExcelToImport(Optional ByVal strSuggestedFile As String = "") As String

        Try
            Dim cdimportFile As New OpenFileDialog

            If strSuggestedFile <> "" Then
                cdimportFile.FileName = strSuggestedFile
                cdimportFile.RestoreDirectory = False
                cdimportFile.InitialDirectory = IO.Path.GetDirectoryName(strSuggestedFile)
            Else
                cdimportFile.RestoreDirectory = True
            End If
            cdimportFile.Title = "NorveNix - Select XLS file to read"
            cdimportFile.Filter = "All Excel Files (*.xls; *.xlsx; *.xlsm)|*.xls;*.xlsx;*.xlsm|Excel 97-2003 Files(*.xls)|*.xls|Excel 2007-2010 Files(*.xlsx)|*.xlsx|Excel Macro Files(*.xlsm)|*.xlsm"
            If cdimportFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                SelectFileExcelToImport = cdimportFile.FileName
            Else
                SelectFileExcelToImport = ""
            End If
            cdimportFile.Dispose()
            cdimportFile = Nothing

        Catch ex As Exception
            ' The error is shown, and the empty return makes AddExcelParameters stop.
            MessageBox.Show(ex.Message)
            SelectFileExcelToImport = ""
        End Try

    End Function

End Class
