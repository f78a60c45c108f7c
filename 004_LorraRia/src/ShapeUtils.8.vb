Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

' The helpers the other pieces of ShapeUtils call: configuration activation, add-on removal, the
' position copy of the split and the update of the code-generated parts.
Partial Public Class ShapeUtils

    ''' <summary>
    ''' Activates the configuration named sConfigName, or the default configuration when the name is
    ''' empty or not found.
    ''' </summary>
    Private Sub Default_Activation(ByVal cIZConfigMgr As IZConfigurationMgr, ByVal sConfigName As String)
        Dim cIZConfig As IZConfiguration = Nothing
        Try
            If sConfigName <> "" Then cIZConfig = cIZConfigMgr.GetConfigurationByName(sConfigName)
        Catch ex As Exception
        End Try
        If cIZConfig Is Nothing Then cIZConfig = cIZConfigMgr.DefaultConfiguration
        If Not cIZConfig Is Nothing Then cIZConfig.Activate(True)
    End Sub

    ''' <summary>The element of the API behind a shape of the automation model (Nothing when none).</summary>
    Private Function GetElementOfShape(ByVal objShape As Object) As IZElement
        Dim cIZElem As IZElement = TryCast(objShape, IZElement)
        If cIZElem Is Nothing Then
            Try
                cIZElem = TryCast(objShape.InstanceShape, IZElement)
            Catch ex As Exception
            End Try
        End If
        Return cIZElem
    End Function

    ''' <summary>
    ''' Removes the code generator's extension object (IPROCodeGen.IPROCodeGenEDO) from the shape.
    ''' True when the shape had one.
    ''' </summary>
    Private Function RemoveEDOs(ByVal objShape As Object) As Boolean
        Dim cIZElem As IZElement = GetElementOfShape(objShape)
        If cIZElem Is Nothing Then Return False
        If Not getCodeGenEDO(cIZElem) Then Return False
        Try
            Dim cICExt As IZExtensibility = cIZElem
            cICExt.RemoveExtensionObject("IPROCodeGen.IPROCodeGenEDO", True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns an active part back into a plain one: removes its catalogue table (attribute set
    ''' IPROActivePart), its Excel links and the extension objects the active parts attach. True when
    ''' the shape was an active part.
    ''' </summary>
    Private Function RemoveProActiveParts(ByVal objShape As Object) As Boolean
        Dim cIZElem As IZElement = GetElementOfShape(objShape)
        If cIZElem Is Nothing Then Return False
        Dim bFound As Boolean = False
        Try
            Dim cIZAttrMgr As IZAttributeMgr = cIZElem.AttributeMgr
            For Each sSet As String In New String() {"IPROActivePart", "IPROActivePartPreview", "IPROActivePart_DrivedFields"}
                If Not cIZAttrMgr.GetAttributeSet(sSet) Is Nothing Then
                    cIZAttrMgr.RemoveAttributeSet(sSet)
                    If sSet = "IPROActivePart" Then bFound = True
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            Dim cICExt As IZExtensibility = cIZElem
            For Each sProgId As String In New String() {"IPROActivePart.EDOMoveCopy", "IPROActivePart.EDOExcelParams", "IPROActivePart.EDOUpdateByExcel"}
                If Not cICExt.GetExtensionObject(sProgId, False) Is Nothing Then
                    cICExt.RemoveExtensionObject(sProgId, True)
                    bFound = True
                End If
            Next
        Catch ex As Exception
        End Try
        Return bFound
    End Function

    ''' <summary>Gives objDestShape the position (frame) of objSrcShape.</summary>
    Private Sub SetEqualPosition(ByVal objSrcShape As Object, ByVal objDestShape As Object)
        Dim objPosition As New ICAOCommon.ICPosition
        objPosition.GetPositionFromShape(objSrcShape)
        objPosition.Shape = objDestShape
        objPosition.SetShapePosition()
    End Sub

    ''' <summary>
    ''' Updates one element of the walk over the scene: a code-generated part or assembly (one that
    ''' carries the code generator's extension object; with the right button every part and
    ''' assembly) gets the default custom properties (DefaultTitles*.dat) it lacks. iNumParts counts
    ''' the elements updated; the progress dialog steps once per element and its Stop button ends
    ''' the walk.
    ''' </summary>
    Private Sub UpdateIPROCodeGenParts(ByVal cApp As Object, ByVal cIZElem As IZElement, ByRef iNumParts As Object, ByVal cProgresDlg As dlgUpdateParts, ByVal bAllParts As Boolean)
        If cIZElem Is Nothing Then Exit Sub
        If cProgresDlg.IsDisposed Then Exit Sub

        Select Case cIZElem.Type
            Case eZElementType.Z_ELEMENT_ASSEMBLY, eZElementType.Z_ELEMENT_PART, eZElementType.Z_ELEMENT_SHEETMETAL_PART, eZElementType.Z_ELEMENT_FACET_PART
                If bAllParts Or getCodeGenEDO(cIZElem) Then
                    AddDefaultCustomsToElement(cIZElem, m_cDefaultTitles, m_cDefaultAssemblyTitles, m_cDefaultPartTitles)
                    iNumParts = CInt(iNumParts) + 1
                End If
                If cProgresDlg.ProgressBar.Value < cProgresDlg.ProgressBar.Maximum Then cProgresDlg.ProgressBar.Value += 1
                cProgresDlg.ProgressBar.Refresh()
                Application.DoEvents()
        End Select
    End Sub

End Class
