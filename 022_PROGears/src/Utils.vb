' Gathers the shared helpers for the gear add-on. The first group reads install, preference and
' standards folders and the UI language from the add-on's key under HKEY_CURRENT_USER\Software,
' falling back to fixed folders on drive C. The second group reads and writes the CAD host's shape
' components (sizebox, position, anchor, behavior, add-on, surface finish) through late-bound
' Object calls. The third group maps shapes to scene tree-shapes and to IZElement objects, builds
' global matrices and runs unit conversions through UnitUtils. The last group is plain 2D
' geometry: angles in degrees measured counterclockwise from +X, distances, closest points and
' turn direction.
Option Strict Off
Option Explicit On

Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports interop.ICApiIronCAD
Imports WW.Math
Imports WW.Math.Geometry
Imports System.IO

Partial Friend Module Utils

    Private Const FILE_THREAD_TEXTURE As String = "3iaoftt.jpg"

    ''' <summary>
    ''' Applies the stored language name to the current thread's UI culture only, so other threads
    ''' keep their culture; an empty or missing value leaves the culture unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim strLang As String
        strLang = ""
        Try
            Dim oKey As Microsoft.Win32.RegistryKey
            oKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If oKey IsNot Nothing Then
                strLang = CType(oKey.GetValue("Language"), String)
                oKey.Close()
            End If
            ' An unknown culture name makes CultureInfo throw, and the empty Catch then keeps the
            ' previous culture.
            If strLang <> "" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLang)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns PrefsDir with any %APPDATA% token expanded to the roaming application data folder.
    ''' For example, "%APPDATA%\Prefs" becomes "&lt;roaming folder&gt;\Prefs"; a missing key or
    ''' value gives the fixed default, which has no trailing backslash.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Dim sFolder As String
        sFolder = ""
        Dim oKey As Microsoft.Win32.RegistryKey
        oKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not oKey Is Nothing Then
            sFolder = CStr(oKey.GetValue("PrefsDir"))
            oKey.Close()
            If sFolder IsNot Nothing AndAlso sFolder.Contains("%APPDATA%") Then
                Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                sFolder = sFolder.Replace("%APPDATA%", appData)
            End If
        End If
        ' CStr of a missing registry value gives Nothing, and in VB string comparison Nothing
        ' equals "", so this fallback covers both a missing and an empty value.
        If sFolder = "" Then
            sFolder = "C:\IronPROXT\Prefs"
        End If
        GetPrefsFolder = sFolder
    End Function

    ''' <summary>
    ''' Opens Software, then the vendor key, then the product key one level at a time, closing each
    ''' parent as soon as its child is open, and returns ApplDir or a default folder that ends in a
    ''' backslash.
    ''' </summary>
    Public Function GetAppFolder() As String
        '/SOFTWARE/Prirevo/IronPROXT
        Dim strAppPath As String
        Dim oRegistry As Microsoft.Win32.RegistryKey

        oRegistry = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        GetAppFolder = Nothing
        If Not oRegistry Is Nothing Then
            Dim oParentKey As Microsoft.Win32.RegistryKey = oRegistry
            oRegistry = oRegistry.OpenSubKey("Prirevo")
            oParentKey.Close()
            If Not oRegistry Is Nothing Then
                oParentKey = oRegistry
                oRegistry = oRegistry.OpenSubKey("IronPROXT")
                oParentKey.Close()
                If Not oRegistry Is Nothing Then
                    strAppPath = CStr(oRegistry.GetValue("ApplDir"))
                    oRegistry.Close()
                End If
            End If
        End If

        ' strAppPath stays Nothing when any key is missing; Nothing compares equal to "" here, so
        ' the default is used and the function never returns Nothing.
        If strAppPath = "" Then
            strAppPath = "C:\IronPROXT\"
        End If
        GetAppFolder = strAppPath
    End Function

    ''' <summary>
    ''' Returns NormeDir, or when it is missing or empty, whatever GetAppFolder returns, so the
    ''' result is never empty.
    ''' </summary>
    Public Function GetNormeFolder() As String
        Dim strNormePath As String
        strNormePath = ""
        Dim oKey As Microsoft.Win32.RegistryKey
        oKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not oKey Is Nothing Then
            strNormePath = CStr(oKey.GetValue("NormeDir"))
            oKey.Close()
        End If

        If strNormePath = "" Then
            strNormePath = GetAppFolder()
        End If
        GetNormeFolder = strNormePath
    End Function

    ''' <summary>
    ''' Writes the first sizebox component: the second argument goes to length, the third to height
    ''' and the fourth to depth. It then resets all three scale factors to 1 so the sizes apply
    ''' unscaled, and sets wireframe display with all links shown.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal shape As Object, _
        ByVal lung As Double, _
        ByVal Width As Double, _
        ByVal alt As Double)

        'Set the Size of the shape
        Dim CompSize As Object
        CompSize = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentLength).Value = lung
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentHeight).Value = Width
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentDepth).Value = alt
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentScaleX).Value = 1
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentScaleY).Value = 1
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentScaleZ).Value = 1
        'property Display as ICAOMain.EyeSizeboxDisplayTypes
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxDisplay).Value = IronCADCOMInterop.EyeSizeboxDisplayTypes.eyeSizeboxDisplayWireframe
        'property Link as ICAOMain.EyeSizeboxLinkHandles
        ' Defines the type of links to be displayed. Links show how a dimension is measured on a shape's sizebox. The display can be set to all temporary measurement links, all shape links, or no links.
        CompSize.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxLink).Value = IronCADCOMInterop.EyeSizeboxLinkHandles.eyeSizeboxLinksAll
    End Sub

    ''' <summary>
    ''' Writes the rotation axis and angle into the anchor component; SetShapeRotation writes the
    ''' same four variables into the position component instead.
    ''' </summary>
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, _
        ByVal RotX As Double, _
        ByVal RotY As Double, _
        ByVal RotZ As Double, _
        ByVal RotAngle As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAnchorComponent).Item(1)
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationX).Value = RotX
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationY).Value = RotY
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationZ).Value = RotZ
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationAngle).Value = RotAngle
    End Sub

    ''' <summary>
    ''' Writes X, Y, Z into the first position component; GetShapePosition reads back the same three
    ''' variables.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, _
       ByVal X As Double, _
       ByVal y As Double, _
       ByVal z As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePositionComponent).Item(1)
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionX).Value = X
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionY).Value = y
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionZ).Value = z
    End Sub

    ''' <summary>
    ''' Fills the ByRef arguments from the position component, so callers pass variables to receive
    ''' the coordinates.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, _
      ByRef X As Double, _
      ByRef Y As Double, _
      ByRef Z As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePositionComponent).Item(1)

        X = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionX).Value
        Y = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionY).Value
        Z = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionZ).Value
    End Sub

    ''' <summary>
    ''' Same variables as SetShapePosition but on the anchor component, so it moves the anchor
    ''' rather than the shape's position.
    ''' </summary>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, _
    ByVal X As Double, _
    ByVal y As Double, _
    ByVal z As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAnchorComponent).Item(1)

        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionX).Value = X
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionY).Value = y
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentPositionZ).Value = z
    End Sub

    ''' <summary>
    ''' Reads the rotation axis and angle from the position component, the one SetShapeRotation
    ''' writes, not the anchor component.
    ''' </summary>
    Public Sub GetShapeRotation(ByVal shape As Object, _
        ByRef RotX As Double, _
        ByRef RotY As Double, _
        ByRef RotZ As Double, _
        ByRef RotAngle As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePositionComponent).Item(1)
        RotX = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationX).Value
        RotY = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationY).Value
        RotZ = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationZ).Value
        RotAngle = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationAngle).Value
    End Sub

    Public Sub SetShapeRotation(ByVal shape As Object, _
        ByVal RotX As Double, _
        ByVal RotY As Double, _
        ByVal RotZ As Double, _
        ByVal RotAngle As Double)

        Dim compShape As Object
        compShape = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyePositionComponent).Item(1)
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationX).Value = RotX
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationY).Value = RotY
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationZ).Value = RotZ
        compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyePositionComponentRotationAngle).Value = RotAngle
    End Sub

    ''' <summary>
    ''' Converts a value given in iUnit to scene units for the given page through a throwaway
    ''' UnitUtils instance.
    ''' </summary>
    Public Function ConvertToSceneUnit(ByVal objPage As Object, _
        ByVal value As Double, _
        ByVal iUnit As UnitUtils.ICUnit) As Double

        Dim cUnit As New UnitUtils
        ConvertToSceneUnit = cUnit.ConvertUnits(objPage, value, iUnit, ICUnit.icSceneUnit)
        cUnit = Nothing
    End Function

    ''' <summary>
    ''' Same as ConvertToSceneUnit but the target is system units.
    ''' </summary>
    Public Function ConvertToSystemUnits(ByVal objPage As Object, _
            ByVal value As Double, _
            ByVal iUnit As UnitUtils.ICUnit) As Double

        Dim cUnit As New UnitUtils
        ConvertToSystemUnits = cUnit.ConvertUnits(objPage, value, iUnit, ICUnit.icSystemUnit)
        cUnit = Nothing
    End Function

    ''' <summary>
    ''' Converts a value from scene units to internal units; the result does not depend on the
    ''' function name.
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double

        Dim cUnit As New UnitUtils
        Dim dblResult As Double

        dblResult = cUnit.ConvertUnits(objPage, dblValue, ICUnit.icSceneUnit, ICUnit.icInternalUnit)
        PageUnitsToCent = dblResult

        cUnit = Nothing
    End Function

    ''' <summary>
    ''' Multiplies by 25.4 to get millimetres, then converts millimetres to scene units. For
    ''' example, 2 in becomes 50.8 mm before conversion.
    ''' </summary>
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double

        Dim cUnit As New UnitUtils

        InchesToPageUnits = cUnit.ConvertUnits(objPage, dblValue * 25.4, ICUnit.icMMUnit, ICUnit.icSceneUnit)

    End Function

    ''' <summary>
    ''' Makes the shape run the add-on identified by strClassID on graphic updates. It reuses the
    ''' first behavior and add-on components when present, so calling it twice does not add
    ''' duplicates.
    ''' </summary>
    Public Sub SetGearBehavior(ByVal objShape As Object, ByVal strClassID As String)

        Dim objBehavior As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).Count = 0 Then
            objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).Add()
        Else
            objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).Item(1)
        End If

        ' The event action and the behavior type are both set so the behavior fires on update.
        objBehavior.Variable(IronCADCOMInterop.EyeBehaviorComponentVariables.eyeBehaviorComponentOnGraphicUpdate).Value = IronCADCOMInterop.EyeEventActions.eyeEventActionDoAction
        objBehavior.Variable(IronCADCOMInterop.EyeBehaviorComponentVariables.eyeBehaviorComponentType).Value = IronCADCOMInterop.EyeMoveBehaviorTypes.eyeBehaviorOnUpdate

        Dim objAddOn As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).Count = 0 Then
            objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).Add()  ' Create the add-on object 
        Else
            objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).Item(1)
        End If

        ' The class ID written here selects the add-on object the host attaches to this shape.
        objAddOn.Variable(IronCADCOMInterop.EyeAddOnComponentVariables.eyeAddOnComponentClassID).Value = strClassID

    End Sub

    ''' <summary>
    ''' Undoes SetGearBehavior by removing only the first behavior component and the first add-on
    ''' component, if any.
    ''' </summary>
    Public Sub ResetShapeBehavior(ByVal objShape As Object)


        Dim objBehavior As Object
        Dim objAddOn As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).Count > 0 Then
            objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).Item(1)
            objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBehaviorComponent).remove(objBehavior)
        End If
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).Count > 0 Then
            objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).Item(1)
            objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeAddOnComponent).remove(objAddOn)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the scene tree-shape whose TSID equals the element's Id, searching from the page
    ''' root's children downward.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object
        Dim lElem As Long
        lElem = cIZElem.Id
        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, lElem)
    End Function
    ''' <summary>
    ''' Maps a shape to its IZElement. It finds the tree-shape that wraps the shape, takes its tsid,
    ''' then asks the active scene document for the element with that id. It returns Nothing when
    ''' the tree-shape, the host application object or a positive id is missing.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As IZElement

        Dim objDevTShape As Object
        Dim ll As Long
        Dim zapp As Object
        Dim iZapp As IZBaseApp
        Dim iDoc As IZSceneDoc
        Dim iDocUtil As IZSceneDocUtility
        Dim iThisElement As IZElement = Nothing

        objDevTShape = XFormShapeToTreeShape(objShape.Application.activePage.shape.ChildShapes, objShape)
        If Not objDevTShape Is Nothing Then
            ll = objDevTShape.tsid
            'ignore any error
            On Error Resume Next

            ' Under Resume Next a failing property read leaves zapp as Nothing, so the second
            ' property is tried and neither failure raises an error.
            zapp = objShape.Application.ZIronCADApp
            If (zapp Is Nothing) Then
                zapp = objShape.Application.ZInovateApp
            End If

            On Error GoTo 0

            ' Without an application object there is no document to query, so Nothing is returned.
            If zapp Is Nothing Then
                Return iThisElement
            End If

            iZapp = CType(zapp, IZBaseApp)
            iDoc = CType(iZapp.ActiveDoc, IZSceneDoc)
            iDocUtil = CType(iDoc, IZSceneDocUtility)

            ' An id of zero or less is not looked up and the result stays Nothing.
            If ll > 0 Then
                iThisElement = iDocUtil.GetElementById(CInt(ll))
            End If

        End If

        Return iThisElement

    End Function


    ''' <summary>
    ''' Depth-first search for the child tree-shape whose InstanceShape is pShape, comparing by
    ''' reference. It descends only into children whose instance Type is 1 or 3 and stops at the
    ''' first match; a Nothing collection returns Nothing.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        Dim pTreeShape As Object = Nothing
        If pChildShapes Is Nothing Then
            Return Nothing

        End If
        Dim pChildShape As Object
        Dim ll As Long
        For ll = 1 To pChildShapes.Count
            pChildShape = pChildShapes.Item(ll)
            If pChildShape.InstanceShape Is pShape Then
                'the pTreeShape is the one we're looking for
                pTreeShape = pChildShapes.Item(ll)
                Exit For
            Else
                If pTreeShape Is Nothing Then
                    ' A match found in a nested level ends the loop at this level too, so the
                    ' first match in tree order is returned.
                    If (((pChildShapes.Item(ll).InstanceShape.Type = 1)) Or ((pChildShapes.Item(ll).InstanceShape.Type = 3))) Then
                        'Recurse into any child tree-shape that
                        'may itself have child tree-shapes.
                        pTreeShape = XFormShapeToTreeShape(pChildShapes.Item(ll).ChildShapes, pShape)
                        If Not pTreeShape Is Nothing Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next ll

        XFormShapeToTreeShape = pTreeShape
    End Function
    ''' <summary>
    ''' Depth-first search by TSID. Unlike XFormShapeToTreeShape, it descends only into children
    ''' whose instance Type is 1, so matches inside Type 3 children are not found.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object

        Dim pShape As Object = Nothing
        If pChildShapes Is Nothing Then
            Return Nothing

        End If
        Dim pChildShape As Object
        Dim ll As Long
        For ll = 1 To pChildShapes.Count
            pChildShape = pChildShapes.Item(ll)
            If pChildShape.TSID = lID Then
                pShape = pChildShapes.Item(ll)
                Exit For
            Else
                If pShape Is Nothing Then
                    If pChildShapes.Item(ll).InstanceShape.Type = 1 Then
                        'Recurse into any child tree-shape that
                        'may itself have child tree-shapes.
                        pShape = findTShapeInScene(pChildShapes.Item(ll).ChildShapes, lID)
                        If Not pShape Is Nothing Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next ll
        findTShapeInScene = pShape
    End Function

    ''' <summary>
    ''' Builds the shape's path by walking up parents and prepending each parent name followed by
    ''' vbCr. The walk stops at the first parent that is Nothing or has a SystemID of 0 or less, and
    ''' that parent's name is left out.
    ''' </summary>
    Public Function GetShapePathName(ByVal objShape As Object) As String
        Dim cSceneUtils As New SceneUtils
        Dim strPath As String = objShape.name
        Dim byPassID As Long
        Dim objParent As Object
        objParent = objShape
        Do
            byPassID = 0
            objParent = cSceneUtils.GetShapeParent(objParent)
            If Not objParent Is Nothing Then
                byPassID = objParent.SystemID
                ' For example, shape "Gear1" under "Asm" (SystemID 12), itself under a root with
                ' SystemID 0, gives "Asm" & vbCr & "Gear1".
                If byPassID > 0 Then
                    strPath = objParent.Name & vbCr & strPath
                End If
            End If
        Loop While byPassID > 0
        GetShapePathName = strPath
        cSceneUtils = Nothing
    End Function

    ''' <summary>
    ''' Divides the current tick count by 60 as a Double and rounds it to Long. Values grow with the
    ''' clock, but calls within the same 60-tick span can return the same number.
    ''' </summary>
    Function GenerateUniqueID() As Long
        GenerateUniqueID = CLng(DateTime.Now.Ticks / 60)
    End Function

    ''' <summary>
    ''' Converts from page units to system units; objPage is ByRef but is not reassigned.
    ''' </summary>
    Public Function GetValueInSystemUnits(ByRef objPage As Object, ByVal Value As Double) As Double

        Dim cUnit As New UnitUtils
        GetValueInSystemUnits = cUnit.ConvertUnits(objPage, Value, ICUnit.icPageUnit, ICUnit.icSystemUnit)
        cUnit = Nothing
    End Function

    ''' <summary>
    ''' Starts from the shape's PositionTransform and multiplies the accumulated matrix in place by
    ''' SizeboxToParentTransform at each level. It climbs one parent per pass and ends after
    ''' processing the first ancestor whose SystemID is 0.
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICAOCommon.ICMatrix4d

        Dim cShape As New ICShape
        Dim cMtrxGlob As ICMatrix4d
        Dim cMtrxSizeBox As ICMatrix4d
        Dim objParent As Object
        Dim cSceneUtil As New SceneUtils
        cShape.Shape = objShape

        'Get Anchor/Position Matrix
        cMtrxGlob = cShape.PositionTransform
        objParent = objShape
        Do

            ' If the shape itself has SystemID 0, there is no climb; the loop runs once and
            ' multiplies by the shape's own sizebox transform.
            If objParent.SystemID <> 0 Then
                objParent = cSceneUtil.GetShapeParent(objParent)
                cShape.Shape = objParent

            End If
            ' The order matters: the transform of the shape now held by cShape is applied after
            ' the parent step, so each level after the first contributes its parent's transform.
            cMtrxSizeBox = cShape.SizeboxToParentTransform
            cMtrxGlob.MultiplySelfByMatrix(cMtrxSizeBox)

        Loop While objParent.SystemID <> 0

        cSceneUtil = Nothing
        cShape = Nothing
        GetGlobalMtrxOfShape = cMtrxGlob
    End Function

    ''' <summary>
    ''' Returns the anchor transform that ICShape computes for the shape.
    ''' </summary>
    Public Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d

        Dim cShape As New ICShape
        cShape.Shape = shape
        GetAnchorMtrx = cShape.AnchorTransform
        cShape = Nothing

    End Function



    ''' <summary>
    ''' Returns the element's transform to global coordinates as an ICMatrix4d, or Nothing when no
    ''' element is found. Any exception is swallowed, so a failure is indistinguishable from a
    ''' missing element.
    ''' </summary>
    Public Function GetElementGlobalMatrix(ByVal objShape As Object) As ICMatrix4d
        Dim objMtrx As ICMatrix4d = Nothing
        Try
            Dim objIZElement As IZElement
            objIZElement = XformShapeToIZElement(objShape)
            If (objIZElement Is Nothing) Then
                Return objMtrx
            End If
            Dim objIZSceneElement As IZSceneElement
            objIZSceneElement = CType(objIZElement, IZSceneElement)
            Dim objZMatrix As IZMathMatrix
            objZMatrix = objIZSceneElement.GetTransformToGlobal()

            ' The element matrix arrives as a flat array; GetMatrix4dFromArray reshapes it and
            ' converts its translation into scene units of the active page.
            objMtrx = Utils.GetMatrix4dFromArray(objZMatrix.Data, objShape.application.activepage)
        Catch ex As Exception

        End Try
        Return objMtrx
    End Function

    ''' <summary>
    ''' Starts and then stops a fresh interactor from the active document's selection manager.
    ''' Resume Next covers the whole routine, so missing objects or failing calls end quietly.
    ''' </summary>
    Public Sub ResetInteractor(ByVal objPage As Object)
        On Error Resume Next
        Dim zapp As Object
        zapp = objPage.Application.ZIronCADApp
        If zapp Is Nothing Then
            zapp = objPage.Application.ZInovateApp
        End If
        If zapp Is Nothing Then
            Exit Sub
        Else
            Dim ICApp As IZBaseApp
            Dim ICSceneDoc As IZSceneDoc
            Dim icSelect As IZSelectionMgr
            Dim icInt As IZInteractor

            ICApp = CType(zapp, IZBaseApp)
            ICSceneDoc = CType(ICApp.ActiveDoc, IZSceneDoc)

            If Not ICSceneDoc Is Nothing Then
                icSelect = ICSceneDoc.SelectionMgr
                If Not icSelect Is Nothing Then
                    ' Every link in the chain from application to interactor is checked for
                    ' Nothing before use, so a missing document or selection manager simply skips
                    ' the start and stop.
                    icInt = icSelect.CreateInteractor
                    If Not icInt Is Nothing Then
                        icInt.Start()
                        icInt.Stop()
                        icInt = Nothing
                        icInt = Nothing
                    End If
                End If
            End If

        End If
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Selects the shape through its wrapping tree-shape, replacing any current selection, then
    ''' refreshes the page. It does nothing when the shape is Nothing or not found in the tree.
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)

        If Not objShape Is Nothing Then
            Dim objDevTShape As Object
            objDevTShape = XFormShapeToTreeShape(objShape.Application.activePage.shape.ChildShapes, objShape)
            If Not objDevTShape Is Nothing Then
                objShape.Application.activePage.SelectItem(objDevTShape, IronCADCOMInterop.EyeSelectActionType.eyeSelectActionReset)
                objShape.Application.activePage.Update()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans the part's history shapes from the last index to the first and returns the first shape
    ''' whose variable identifier equals strVarName. When names repeat, the highest index wins; it
    ''' returns Nothing for a Nothing part or no match.
    ''' </summary>
    Public Function GetIShapeByVarName(ByVal pPart As Object, ByVal strVarName As String) As Object
        Dim objResult As Object = Nothing
        If pPart IsNot Nothing Then
            Dim cSceneUtil As New SceneUtils
            Dim objHistory As Object
            Dim objIShapeshapes As Object
            objHistory = cSceneUtil.GetShapeHistory(pPart)
            Dim iCount As Integer
            Dim Shape As Object
            Dim pVariable As Object
            objIShapeshapes = objHistory.Shapes
            For iCount = objIShapeshapes.Count To 1 Step -1
                Shape = objIShapeshapes.Item(iCount)
                If Shape IsNot Nothing Then
                    If Shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
                        pVariable = Shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
                        ' The equality test is an ordinary VB string comparison, so the case must
                        ' match under the default binary compare.
                        If pVariable.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentIdentifier, 100).Value = strVarName Then
                            objResult = Shape
                            cSceneUtil = Nothing
                            Exit For
                        End If
                    End If
                End If
            Next
            cSceneUtil = Nothing
        End If
        Return objResult
    End Function

    ''' <summary>
    ''' Applies a tooth texture image to the gear. itype selects the image and projection: 1 through
    ''' 5 are handled and any other value returns without changes. It also returns early when the
    ''' image file is missing or the surface finish cannot be created.
    ''' </summary>
    Public Sub SetSurfaceFinishTeeth(ByVal objGear As Object, _
        ByVal dblXPoint As Double, _
        ByVal dblYPoint As Double, _
        ByVal dblZPoint As Double, _
        ByVal dblSize As Double, _
        ByVal itype As Integer)

        Dim objShapeComponents As Object
        Dim objNew As Object
        Dim dblXNorm As Double, dblYNorm As Double, dblZNorm As Double

        Dim cAppUtils As AppUtils = New AppUtils
        Dim strImageTexture As String


        Dim dblSkew As Double = 0
        Dim strFolder As String
        'Get the App Home folder and store in strFolder
        strFolder = GetAppFolder()
        If strFolder Is Nothing Then
            Exit Sub
        End If
        'Be sure strFolder ends with the "\" character.
        If Not strFolder.EndsWith("\") Then
            strFolder = strFolder & "\"
        End If
        ' Image files are resolved under the Images subfolder of the application folder returned
        ' by GetAppFolder.
        Select Case itype
            Case 1
                'case of PGH spur gear
                strImageTexture = strFolder & "Images\vGearTeeth.jpg"
                dblSkew = 10
            Case 2
                'case of PGH crown gear
                If dblSize < 30 Then
                    strImageTexture = strFolder & "Images\radP_GearT.jpg"
                Else
                    strImageTexture = strFolder & "Images\radG_GearT.jpg"
                End If
                dblSkew = 0
            Case 3
                'case of PGH radial gear
                strImageTexture = strFolder & "Images\vGearTeeth.jpg"
                dblSkew = 0

            Case 4
                'case of PGH cam gear
                strImageTexture = strFolder & "Images\vGearTeeth.jpg"
                dblSkew = 0

            Case 5
                'case of PGH begin of spur gear
                strImageTexture = strFolder & "Images\vBGearTeeth.jpg"

            Case Else
                Exit Sub
        End Select

        If Not File.Exists(strImageTexture) Then
            Exit Sub
        End If
        ' Reuses the first surface finish component if there is one, so repeated calls replace the
        ' texture settings rather than stacking components.
        If objGear.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSurfaceFinishComponent).Count = 0 Then
            objShapeComponents = objGear.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSurfaceFinishComponent).Add()
        Else
            objShapeComponents = objGear.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSurfaceFinishComponent).Item(1)
        End If

        'prendo le coordinate della normale per poter definire lo slide e lo up
        objGear.GetNormal(dblXNorm, dblYNorm, dblZNorm)

        ' The gear is updated before the finish is created so the finish is applied to the current
        ' geometry.
        objGear.Update()

        ' From here on errors are ignored, so a failing projection setter leaves that setting
        ' unchanged without stopping the routine.
        On Error Resume Next
        ' Type 5 creates the finish with fixed arguments; the other types create it at the given
        ' point.
        If itype = 5 Then
            objNew = objShapeComponents.SurfaceFinish(0.01, 0.01, 0, 100, 100, 0)
        Else
            objNew = objShapeComponents.SurfaceFinish(dblXPoint, dblYPoint, dblZPoint)
        End If


        ' Err is checked only after creation, because objNew would be unusable if creation failed.
        If Err.Number <> 0 Then
            Exit Sub
        End If

        objNew.TextureFile = strImageTexture

        If itype = 2 Then
            'case of PGH crown gear
            objNew.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eyeTextureProjectionSpherical
            ' Projection sizes are given in page units and converted to scene units of the gear's
            ' page.
            objNew.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.icPageUnit)
            objNew.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.icPageUnit)

        ElseIf itype = 3 Then
            'case of PGH radial gear      
            objNew.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eyeTextureProjectionPlanarZ
            objNew.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 10, UnitUtils.ICUnit.icPageUnit)
            objNew.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.icPageUnit)
            objNew.SetSlideDirection(1, 0, -100, 0)
            objNew.SetUpDirection(1, 0, 0, 1)

        ElseIf itype = 4 Then
            'case of PGH cam gear           
            objNew.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eyeTextureProjectionPlanarZ
            objNew.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 10, UnitUtils.ICUnit.icPageUnit)

            objNew.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 80, UnitUtils.ICUnit.icPageUnit)
            objNew.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.icPageUnit)
            objNew.SetSlideDirection(1, 0, 0, 1)
            objNew.SetUpDirection(1, 0, 1, 0)

        ElseIf itype = 5 Then
            objNew.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eyeTextureProjectionPlanarX
            objNew.ProjectionWidth(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.icPageUnit)
            objNew.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 30, UnitUtils.ICUnit.icPageUnit)
            objNew.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 5, UnitUtils.ICUnit.icPageUnit)
            objNew.VerticalRatio(1) = ConvertToSceneUnit(objGear.page, 1, UnitUtils.ICUnit.icPageUnit)
        Else
            ' Type 1 ends up here: planar X projection with height 40 and horizontal ratio 20 in
            ' page units, and Z as the up direction.
            objNew.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eyeTextureProjectionPlanarX
            objNew.ProjectionHeight(1) = ConvertToSceneUnit(objGear.page, 40, UnitUtils.ICUnit.icPageUnit)
            objNew.HorizontalRatio(1) = ConvertToSceneUnit(objGear.page, 20, UnitUtils.ICUnit.icPageUnit)
            objNew.SetUpDirection(1, 0, 0, 1)

        End If
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Returns the direction from point 1 to point 2 in degrees, counterclockwise from +X, in the
    ''' range 0 to below 360. For example, (0,0) to (1,1) gives 45, and (0,0) to (1,-1) gives -45,
    ''' which becomes 315.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal dx1 As Double, _
    ByVal dy1 As Double, _
    ByVal dx2 As Double, _
    ByVal dy2 As Double) As Double
        Dim dAngle As Double
        dAngle = Atn2((dx2 - dx1), (dy2 - dy1))
        dAngle = dAngle * 180 / Math.PI

        ' Negative results from Atn2 are shifted into range; a value that rounds to exactly 360 is
        ' folded back to 0.
        If dAngle < 0 Then dAngle = 360 - System.Math.Abs(dAngle)
        If dAngle = 360 Then dAngle = 0
        GetAngleBetweenTwoPoints = dAngle

    End Function
    ''' <summary>
    ''' Computes the angle of the vector (x, Y) in radians, from -pi to pi, and returns it as
    ''' Single. For example, (0,1) gives pi/2 and (-1,0) gives pi.
    ''' </summary>
    Function Atn2(ByVal x As Double, ByVal Y As Double) As Single
        ' Replacing a zero Y avoids dividing by zero. For Y = 0 and x > 0 the result is about 0;
        ' for x = 0 and Y = 0 it is pi/2, so coincident points report 90 degrees.
        If Y = 0 Then Y = 0.0000000000001
        Atn2 = (Math.Atan(Math.Abs(x) / Math.Abs(Y)) * Math.Sign(x) - Math.PI / 2) * Math.Sign(-Y)
    End Function


    ''' <summary>
    ''' True only for a shape whose Type is 3 and whose first variable component has an identifier
    ''' starting with "PROGears".
    ''' </summary>
    Public Function isAnIronPROGear(ByVal objShape As Object) As Boolean
        isAnIronPROGear = False
        Dim propList As Object
        If objShape.Type = 3 Then
            If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
                propList = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
                Dim strcname As String
                strcname = propList.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentIdentifier, 1).Value
                If strcname.StartsWith("PROGears") Then
                    isAnIronPROGear = True
                Else
                End If
            Else
            End If
        Else
        End If
    End Function
    ''' <summary>
    ''' Maps the exact identifier of the first variable component to a family code: Spur 0, Rack 1,
    ''' Bevel 2, Sprocket 3, Pulley 4. Any other identifier, or a shape with no variable component,
    ''' gives -1; the shape Type is not checked here.
    ''' </summary>
    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer
        GetFamilyOfComponent = -1
        'define the family of the gear
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            Dim normGear As Object
            normGear = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            Dim strComponent As String
            strComponent = normGear.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableComponentIdentifier, 1).Value

            Select Case strComponent
                Case "PROGears.Spur"
                    GetFamilyOfComponent = 0
                Case "PROGears.Rack"
                    GetFamilyOfComponent = 1
                Case "PROGears.Bevel"
                    GetFamilyOfComponent = 2
                Case "PROGears.Sprocket"
                    GetFamilyOfComponent = 3
                Case "PROGears.Pulley"
                    GetFamilyOfComponent = 4
                Case Else
            End Select
        End If
    End Function
    ''' <summary>
    ''' Euclidean distance in the plane; for example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Public Function GetPointDistance(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double) As Double
        Dim XD As Double, Yd As Double, dist As Double
        XD = (dx1 - dx2)
        Yd = (dy1 - dy2)
        dist = Math.Sqrt(XD ^ 2 + Yd ^ 2)
        Return dist
    End Function

    ''' <summary>
    ''' Moves from the start point by dblDist along dblAngle, in degrees counterclockwise from +X,
    ''' the same convention GetAngleBetweenTwoPoints returns. For example, (0,0), distance 10 and
    ''' angle 90 give about (0,10).
    ''' </summary>
    Public Sub MovePointAtDistanceAndAngle(ByVal dxStart As Double, ByVal dyStart As Double, ByVal dblDist As Double, ByVal dblAngle As Double, ByRef dXDest As Double, ByRef dYDest As Double)

        Try
            dXDest = dxStart + dblDist * Math.Cos(dblAngle * Math.PI / 180)
            dYDest = dyStart + dblDist * Math.Sin(dblAngle * Math.PI / 180)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Reshapes a 16-element array in row order into a 4x4 matrix. The array must hold at least 16
    ''' values. Rows 0 to 2 are copied as they are, while row 3's first three values are translation
    ''' and are converted from system to scene units.
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim dblData(3, 3) As Double
        Dim cUnitsUtils As UnitUtils = New UnitUtils
        Dim objFinalMtrx As ICMatrix4d = New ICMatrix4d
        cUnitsUtils.Page = objPage

        dblData(0, 0) = mtx(0)
        dblData(0, 1) = mtx(1)
        dblData(0, 2) = mtx(2)
        dblData(0, 3) = mtx(3)

        dblData(1, 0) = mtx(4)
        dblData(1, 1) = mtx(5)
        dblData(1, 2) = mtx(6)
        dblData(1, 3) = mtx(7)

        dblData(2, 0) = mtx(8)
        dblData(2, 1) = mtx(9)
        dblData(2, 2) = mtx(10)
        dblData(2, 3) = mtx(11)

        ' The page is given to the converter through its Page property before these calls, and
        ' Nothing is passed as the page argument.
        dblData(3, 0) = cUnitsUtils.ConvertUnits(Nothing, mtx(12), ICUnit.icSystemUnit, ICUnit.icSceneUnit)
        dblData(3, 1) = cUnitsUtils.ConvertUnits(Nothing, mtx(13), ICUnit.icSystemUnit, ICUnit.icSceneUnit)
        dblData(3, 2) = cUnitsUtils.ConvertUnits(Nothing, mtx(14), ICUnit.icSystemUnit, ICUnit.icSceneUnit)
        dblData(3, 3) = mtx(15)

        objFinalMtrx.SetMatrix(dblData)

        Return objFinalMtrx
    End Function

    ''' <summary>
    ''' Returns through the ByRef arguments the point on the segment nearest to the given point,
    ''' using the geometry library's Segment2D.
    ''' </summary>
    Public Sub GetClosestPointToSegment(ByVal dStartX As Double, _
    ByVal dStartY As Double, _
    ByVal dEndX As Double, _
    ByVal dEndY As Double, _
    ByVal dPointX As Double, _
    ByVal dPointY As Double, _
    ByRef dResPointX As Double, _
    ByRef dResPointY As Double)

        Dim intSegment As Segment2D = New Segment2D(dStartX, dStartY, dEndX, dEndY)
        Dim ptPoint As Point2D = New Point2D(dPointX, dPointY)
        Dim ptRes As Point2D = intSegment.GetClosestPoint(ptPoint)

        dResPointX = ptRes.X
        dResPointY = ptRes.Y

    End Sub

    ''' <summary>
    ''' Evaluates the z component of (p1 - p2) x (p3 - p2) and returns True when it is positive. For
    ''' example, (1,0), (0,0), (0,1) gives 1*1 - 0*0 = 1, so True: moving west and then north is a
    ''' right (clockwise) turn with Y pointing up. Collinear points give False.
    ''' </summary>
    Function ArePointsClockwise(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double, ByVal dx3 As Double, ByVal dy3 As Double) As Boolean
        Dim dx12 As Double = dx1 - dx2
        Dim dy12 As Double = dy1 - dy2
        Dim dx32 As Double = dx3 - dx2
        Dim dy32 As Double = dy3 - dy2
        If dx12 * dy32 - dy12 * dx32 > 0 Then
            Return True
        End If
        Return False

    End Function

End Module
