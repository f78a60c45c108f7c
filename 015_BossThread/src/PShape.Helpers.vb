Imports System.Math
Imports System.Runtime.InteropServices
Imports ICAOCommon
Imports ICAOCOMInterop = IronCADCOMInterop

Imports IronCADCOMInterop

Partial Public Class PShape

#Region "Local Declarations"

#Region "Private Methods"

    ''' <summary>
    ''' Add a surface finish on the thread face
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSurfaceFinishThread(ByVal objIShape As Object, _
                                       ByVal dblXPoint As Double, _
                                       ByVal dblYPoint As Double, _
                                       ByVal dblZPoint As Double, _
                                       ByVal dDiam As Double, _
                                       ByVal dPitch As Double)


        Const c_strTextureName As String = "3iaoftt.jpg"

        Dim objBaseShape As Object
        Dim objShape As Object
        Dim dDirX As Double
        Dim dDirY As Double
        Dim dDirZ As Double

        Dim app As String = Utils.GetAppFolder

        Dim strImagePath As String = app & "\Images\" & c_strTextureName

        ' Without the texture image the thread face gets no texture, and no error is raised.
        If Not My.Computer.FileSystem.FileExists(strImagePath) Then
            Exit Sub
        End If

        ' The first texture component is reused if there is one, so repeated calls don't stack up
        ' extra components.
        If objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Count = 0 Then
            objBaseShape = objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Add()
        Else
            objBaseShape = objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Item(1)
        End If

        ' The shape normal becomes the texture's up direction further down.
        objIShape.GetNormal(dDirX, dDirY, dDirZ)
        objIShape.Update()

        ' Errors stay suppressed until On Error GoTo 0, so failures in the property sets below are
        ' ignored as well.
        On Error Resume Next
        'Add a surface finish corresponding to the coordinates 

        objShape = objBaseShape.SurfaceFinish(dblXPoint, dblYPoint, dblZPoint, -1, -1, 0)

        If Err.Number = 0 Then

            objShape.TextureFile = strImagePath
            objShape.ProjectionType(1) = EyeTextureProjectionTypes.eTexProjTypePlanar
            objShape.VerticalRatio(1) = 1
            objShape.HorizontalRatio(1) = 1
            ' The width is the thread circumference, so one image width wraps once around the
            ' diameter; a diameter of 10 gives about 31.42.
            objShape.ProjectionWidth(1) = PI * dDiam
            ' If InchesToPageUnits(m_objPage, 1) is 1 and dPitch is 0.25, objPitch is 4 and the
            ' height is InchesToPageUnits of 6.25 / 4 = 1.5625.
            Dim objPitch As Object = Utils.InchesToPageUnits(m_objPage, 1) / dPitch
            objShape.ProjectionHeight(1) = Utils.InchesToPageUnits(m_objPage, 6.25 / objPitch)

            'The projection width direction should correspond to thread diameter.
            objShape.SetUpDirection(1, dDirX, dDirY, dDirZ)
            objShape.Flip(1) = True

            objIShape.Update()

            ' Height, up direction and flip are set again after Update, so keep both passes the
            ' same when changing either.
            objShape.ProjectionHeight(1) = Utils.InchesToPageUnits(m_objPage, 6.25 / objPitch)
            'The projection width direction should correspond to thread diameter.
            objShape.SetUpDirection(1, dDirX, dDirY, dDirZ)
            objShape.Flip(1) = True


        End If

        ' Restores normal error raising for code after this method.
        On Error GoTo 0


    End Sub

    ''' <summary>
    ''' Return the Size box's height
    ''' </summary>
    ''' <param name="objIShape"></param>
    ''' <returns>Size box's height</returns>
    ''' <remarks></remarks>
    Private Function GetSizeBoxHeight(ByVal objIShape As Object) As Double

        Dim objIShapeComponent As Object

        ' Assumes the shape has a size box component and uses the first one.
        objIShapeComponent = objIShape.Components(EyeShapeComponentTypes.eShpCompSizebox).Item(1)

        Return objIShapeComponent.Variable(EyeSizeboxComponentVariables.eSboxCompVarHeight).Value

    End Function

    ''' <summary>
    ''' Return the Size box's width
    ''' </summary>
    ''' <param name="objIShape"></param>
    ''' <returns>Size box's width</returns>
    ''' <remarks></remarks>
    Private Function GetSizeBoxWidth(ByVal objIShape As Object) As Double

        Dim objIShapeComponent As Object

        objIShapeComponent = objIShape.Components(EyeShapeComponentTypes.eShpCompSizebox).Item(1)

        Return objIShapeComponent.Variable(EyeSizeboxComponentVariables.eSboxCompVarWidth).Value

    End Function

    ''' <summary>
    ''' Return wether the Size box's width is formulated
    ''' </summary>
    ''' <param name="objIShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsSizeBoxWidthParametric(ByVal objIShape As Object) As Boolean
        Dim bRet As Boolean = False

        Dim objIShapeComponent As Object
        objIShapeComponent = objIShape.Components(EyeShapeComponentTypes.eShpCompSizebox).Item(1)

        ' The variable counts as parametric when its expression is not empty.
        If objIShapeComponent.Variable(EyeSizeboxComponentVariables.eSboxCompVarWidth).Expression <> "" Then
            bRet = True
        Else
            bRet = False
        End If


        Return bRet

    End Function

    ''' <summary>
    ''' Return True if shape is an IPRO library part
    ''' </summary>
    ''' <param name="objShape">Pipe shape</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsMelneToPart(ByVal objShape As Object) As Boolean
        Dim bRet As Boolean = False

        'Only insert part object have component of type eShpCompVariables
        If objShape.Components(EyeShapeComponentTypes.eShpCompVariables).Count > 0 Then
            Dim objVariable As Object = objShape.Components(EyeShapeComponentTypes.eShpCompVariables).Item(1)

            'Only object from MelneTo have variable set to value "MelneTo"
            If objVariable.Variable(EyeVariableComponentVariables.eVarCompVarName, 1).Value = "MelneTo" Then bRet = True
        End If

        Return bRet

    End Function

#End Region

#End Region

End Class

''' <summary>
''' Lets a native window handle serve as a Windows Forms owner window.
''' </summary>
Public Class Win32HWNDWrapper
    Implements IWin32Window

    ' Declare a local variable to hold the handle
    Private _hwnd As IntPtr

    ' Implement the IWin32Window interface (i.e., the Handle property)
    ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    ' Create our Win32HWNDWrapper (we have to construct so the handle is required)
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

End Class
