' Helpers for a CAD add-in. They read the per-user registry key that holds the add-in's culture,
' template, application and preference folders, and they read or write the position, rotation,
' lock, expression and size values on a shape's first component of a given type. They convert
' between scene-tree shapes and API elements by id lookup, by recursive search, or by temporarily
' replacing the page selection, which is then restored. They turn a global point into a shape's
' local frame by walking the tree-shape parent chain and composing transforms. They also detect
' unfolded sheet-metal parts and load title lists from tab-separated files in the preferences
' folder.
Imports ICAOCommon
Imports TalreNia
Imports Microsoft.Win32
Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports CMCApi
Imports System.Text

Imports interop
Partial Module Utils


    ''' <summary>
    ''' Applies the registry "Language" value as the UI culture of the calling thread only, so it
    ''' must run on each thread that loads localized resources. An unknown culture name or a
    ''' registry failure is swallowed, and the culture stays as it was.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim lang As String = ""

        Try
            Dim regkey As RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (Not regkey Is Nothing) Then
                lang = CStr(regkey.GetValue("Language"))
            End If

            ' A missing key or value leaves lang empty, so the thread keeps its current UI
            ' culture.
            If lang <> "" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(lang)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the "TemplateDir" registry value with %APPDATA% expanded, for example
    ''' "%APPDATA%\Tpl" becomes the user's roaming folder plus "\Tpl". It returns "" when the key is
    ''' absent or any step throws.
    ''' </summary>
    Public Function GetTemplateFolder() As String
        Dim result As String = ""

        Try
            Dim regkey As RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (Not regkey Is Nothing) Then
                result = CStr(regkey.GetValue("TemplateDir"))
                ' When the value is missing, CStr yields Nothing, Contains throws, and the catch
                ' below turns this into "".
                If (result.Contains("%APPDATA%")) Then
                    Dim sAppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    result = result.Replace("%APPDATA%", sAppDataFolder)
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Unlike its siblings, this opens the key one level at a time and has no exception handling,
    ''' so a registry access error reaches the caller.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim result As String

        Dim regkey As RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        result = Nothing

        If (Not regkey Is Nothing) Then
            regkey = regkey.OpenSubKey("Prirevo")
            If (Not regkey Is Nothing) Then
                regkey = regkey.OpenSubKey("IronPROXT")
                If (Not regkey Is Nothing) Then
                    result = CStr(regkey.GetValue("ApplDir"))
                End If
            End If
        End If

        ' VB's "=" treats Nothing as equal to "", so a missing key and an empty value both fall
        ' back to the default, which ends with a backslash.
        If result = "" Then
            result = "C:\IronPROXT\"
        End If
        ' In VB "\\" is two literal backslashes, so doubled separators collapse: "C:\\App\\"
        ' becomes "C:\App\". The default path is unaffected.
        Return result.Replace("\\", "\")
    End Function

    ''' <summary>
    ''' Same lookup as the template folder but for "PrefsDir". The IsNot Nothing test replaces the
    ''' exception path, and an empty result falls back to a default with no trailing backslash,
    ''' which is what callers expect since they append "\Customs\...".
    ''' </summary>
    Function GetPrefsFolder() As String
        Dim prefsFolder As String = ""
        Dim regkey As RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

        If Not regkey Is Nothing Then
            prefsFolder = CStr(regkey.GetValue("PrefsDir"))

            If (prefsFolder IsNot Nothing AndAlso prefsFolder.Contains("%APPDATA%")) Then
                Dim sAppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                prefsFolder = prefsFolder.Replace("%APPDATA%", sAppDataFolder)
            End If
        End If

        If prefsFolder = "" Then
            prefsFolder = "C:\IronPROXT\Prefs"
        End If

        Return prefsFolder
    End Function

    ''' <summary>
    ''' Sets the first sizebox component of the shape to the given length (lung), width and height
    ''' (alt). It also sets the three facing variables to 1, makes both the handles and the echo
    ''' visible, and links all handles.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSizeboxComponent).Item(1)

        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentLength).Value = lung
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentWidth).Value = Width
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentHeight).Value = alt
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentXFacing).Value = 1
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentYFacing).Value = 1
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentZFacing).Value = 1
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentDisplayType).Value = IronCADCOMInterop.EyeSizeboxDisplayTypes.eSizeboxHandleAndEchoVisible
        comp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eSizeboxComponentLockVisibility).Value = IronCADCOMInterop.EyeSizeboxLinkHandles.eAllHandlesLinked
    End Sub

    ''' <summary>
    ''' Reads the X, Y and Z position values from the shape's first position-and-anchor component.
    ''' The same component is used by every position and rotation helper below.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo i valori

        X = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value
        Y = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Value
        Z = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Value

    End Sub
    ''' <summary>
    ''' Applies one lock flag to all seven placement variables together: the three position values,
    ''' the three rotation-axis components and the rotation angle.
    ''' </summary>
    Public Sub LockShapePosition(ByVal shape As Object, ByVal bLock As Boolean)

        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        ' setto i locks
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal).Lock = bLock
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle).Lock = bLock


    End Sub

    ''' <summary>
    ''' Writes only the position values. Any locks or expressions on those variables are left as
    ''' they are.
    ''' </summary>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        ' primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)

        ' setto i valori
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value = X
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Value = y
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Value = z
    End Sub

    ''' <summary>
    ''' Returns the expression text of each position variable rather than its evaluated value.
    ''' </summary>
    Public Sub GetShapePositionExpression(ByVal shape As Object, ByRef strX As String, ByRef strY As String, ByRef strZ As String)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo le espressioni

        strX = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).expression
        strY = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).expression
        strZ = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).expression

    End Sub
    ''' <summary>
    ''' Reads only the position locks. The rotation locks are read by GetShapeRotationLocks.
    ''' </summary>
    Public Sub GetShapePositionLocks(ByVal shape As Object, ByRef bX As Boolean, ByRef bY As Boolean, ByRef bZ As Boolean)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo i lock

        bX = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).lock
        bY = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).lock
        bZ = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).lock

    End Sub


    ''' <summary>
    ''' Writes the X/Y/Z position variables on the first component whose type is the enum value 5,
    ''' instead of the named position-and-anchor component used elsewhere.
    ''' </summary>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(CType(5, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)


        ' setto i valori

        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value = X
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Value = y
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Value = z
    End Sub

    ''' <summary>
    ''' Checks whether strx can be stored as the X-position expression. It does this by assigning it
    ''' temporarily and then restoring the variable's previous expression or value and its lock. An
    ''' empty strx changes nothing and returns the default False.
    ''' </summary>
    Public Function VerifyShapeExpressionPosition(ByVal Shape As Object, ByVal strx As String) As Boolean

        Dim compShape As Object
        compShape = Shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)

        ' The lock, expression and value are captured first so that the original state can be put
        ' back after the trial assignment.
        Dim binitLock As Boolean = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Lock

        Dim srtExpression As String = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Expression
        Dim dvalue As Double = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value

        ' The lock has to be released first, or the trial expression could not be written.
        If Not strx = "" Then
            compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Lock = False
            ' Clearing first means a leftover old expression cannot be mistaken for acceptance of
            ' strx when the non-empty check runs below.
            compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Expression = ""
            compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Expression = strx
            ' True only when the variable still holds a non-empty expression after strx was
            ' assigned.
            If compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Expression <> "" Then
                VerifyShapeExpressionPosition = True
            Else
                VerifyShapeExpressionPosition = False
            End If
            ' Restores the expression if one existed. Otherwise it restores the plain value, so a
            ' variable that had no expression gets none again.
            If srtExpression <> "" Then
                compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Expression = srtExpression
            Else
                compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value = dvalue
            End If
            ' The lock is restored last, after the value or expression has been written back.
            compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Lock = binitLock
        End If

    End Function

    ''' <summary>
    ''' Reads the rotation axis components and the rotation angle from the same component used by
    ''' the position helpers.
    ''' </summary>
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo i valori

        RotX = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal).Value
        RotY = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal).Value
        RotZ = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal).Value
        RotAngle = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle).Value

    End Sub

    ''' <summary>
    ''' Writes the axis and angle together. The caller supplies an axis and angle that belong
    ''' together.
    ''' </summary>
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)

        'setto i valori
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal).Value = RotX
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal).Value = RotY
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal).Value = RotZ
        comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' Expression counterpart of GetShapeRotation. It returns the formula text, which may be empty,
    ''' for each rotation variable.
    ''' </summary>
    Public Sub GetShapeRotationExpression(ByVal shape As Object, ByRef strX As String, ByRef strY As String, ByRef strZ As String, ByRef strAngle As String)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo le espressioni
        strX = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal).expression
        strY = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal).expression
        strZ = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal).expression
        strAngle = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle).expression

    End Sub

    ''' <summary>
    ''' Reads the locks of the three rotation-axis components and the angle, in the same order as
    ''' GetShapeRotation.
    ''' </summary>
    Public Sub GetShapeRotationLocks(ByVal shape As Object, ByRef bX As Boolean, ByRef bY As Boolean, ByRef bZ As Boolean, ByRef bAngle As Boolean)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)


        'leggo i lock
        bX = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal).lock
        bY = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal).lock
        bZ = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal).lock
        bAngle = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle).lock

    End Sub

    'MODIFICA PER PORTARE GLOBAL A SHAPE POSITION
    'recherche le repere global de la piece
    'recherche l'offset en x,y,z ( tout en prennant les espectives mirroirs en compte )
    'applique une rotation à l'inverse de l'angle de rotation pour revenir
    'au repere local ( shape )

    '    IN : DX DY DZ : Global Coord
    '    OUT : DX DY DZ : LOCAL SHAPE COORDS System
    Public Sub convertGlobalPositionToShapePosition(ByVal objTShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        ' dx, dy and dz come in as global coordinates and go out expressed in the shape's local
        ' frame. The composed global matrix supplies the rotation, with parent mirroring folded
        ' in. The translation comes from a separate, unmirrored walk of the same parent chain.
        Dim m_GlobalTShapeMatrix As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d
        Dim m_ShapeLocal As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim m_ShapeGlobal As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim m_ShapeRev As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d

        'recherche le repere global de la piece
        m_GlobalTShapeMatrix = GetGlobalMtrxOfShape(objTShape)
        Dim dTshapePosX, dTshapePosY, dTshapePosZ As Double
        Dim dRotationAngle As Double

        ' Reduces the composed rotation to a single axis (stored in m_ShapeGlobal) and an angle,
        ' so that one rotation about that axis can undo it.
        m_GlobalTShapeMatrix.GetVectorAxisAndAngle(m_ShapeGlobal, dRotationAngle)

        GetTShapeGlobalPosition(objTShape, dTshapePosX, dTshapePosY, dTshapePosZ)
        ' Moves the point into a frame centred on the shape origin. For example, with the shape at
        ' (10,0,0) and a global point (10,5,0), the offset is (0,5,0).
        m_ShapeRev.SetPosition(dx - dTshapePosX, dy - dTshapePosY, dz - dTshapePosZ)

        'applique une rotation à l'inverse de l'angle de rotation pour revenir
        'au repere local ( shape )
        m_ShapeRev.RotateAboutArbitraryAxis(m_ShapeGlobal, -dRotationAngle)


        ' GET AND OUTPUT SHAPE POSITION
        m_ShapeRev.GetPosition(dTshapePosX, dTshapePosY, dTshapePosZ)
        ' Continuing the example, with a 90-degree rotation about Z in the library's right-handed
        ' convention, rotating (0,5,0) by -90 degrees gives the local point (5,0,0).
        dx = dTshapePosX
        dy = dTshapePosY
        dz = dTshapePosZ

    End Sub

    ''' <summary>
    ''' Composes the shape's own position transform with each ancestor's sizebox-to-parent
    ''' transform, walking up until an ancestor's instance shape has SystemID 0. Mirrored ancestors
    ''' have their transform reflected before it is composed.
    ''' </summary>
    Private Function GetGlobalMtrxOfShape(ByVal objTreeShape As Object) As ICAOCommon.ICMatrix4d
        Dim ShapePartToParent As ICAOCommon.ICMatrix4d
        Dim pMtx As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d
        Dim Shape As ICAOCommon.ICShape = New ICAOCommon.ICShape
        ' A single ICShape wrapper is reused, and its Shape is reassigned for every ancestor.
        Shape.Shape = objTreeShape.InstanceShape
        pMtx = Shape.PositionTransform
        Dim parentTreeShape As Object
        ' Every late-bound call from here on can fail. Errors do not throw; they set Err and stop
        ' the loop, and the matrix built so far is returned.
        On Error Resume Next

        parentTreeShape = objTreeShape
        Do
            parentTreeShape = parentTreeShape.Parent

            If parentTreeShape.InstanceShape.SystemID <> 0 Then
                ' With Resume Next, a failed SystemID read can fall into this block, so Err is
                ' checked again before the transform is used.
                If Err.Number = 0 Then
                    Shape.Shape = parentTreeShape.InstanceShape
                    ShapePartToParent = Shape.SizeboxToParentTransform
                    ' The mirror test reads the ancestor's own mirrored-about-plane flag, so only
                    ' ancestors that are mirrored themselves are reflected.
                    If isShapeMirrored(parentTreeShape) Then
                        mirrorTheMatrix(ShapePartToParent)
                    End If
                    pMtx.MultiplySelfByMatrix(ShapePartToParent)
                End If
            End If

        Loop Until (parentTreeShape.InstanceShape.SystemID = 0 Or Err.Number <> 0)

        ' Turns error trapping back off before returning, so later code in the caller is not
        ' silently resumed.
        On Error GoTo 0

        Return pMtx
    End Function

    ''' <summary>
    ''' Returns the mirrored-about-plane flag from the shape's first position-and-anchor component.
    ''' A late-bound value is converted to Boolean here.
    ''' </summary>
    Private Function isShapeMirrored(ByVal ctShape As Object) As Boolean
        Dim bMirror As Boolean

        Dim compShape As Object
        compShape = ctShape.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePositionAndAnchorComponent).Item(1)

        bMirror = compShape.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentMirroredAboutPlane).Value

        Return (bMirror)
    End Function
    ''' <summary>
    ''' Reflects the matrix across its Y axis only when its determinant is positive. A matrix that
    ''' already carries a reflection has a negative determinant and is left alone, which prevents
    ''' mirroring it twice.
    ''' </summary>
    Private Sub mirrorTheMatrix(ByVal pMtx As ICAOCommon.ICMatrix4d)
        If pMtx.Determinant > 0 Then
            Dim m_GlobalizedMtrx As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d
            Dim m_CoTransform As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d
            ' Builds the co-transform diag(1, -1, 1, 1), which flips the Y axis only.
            m_CoTransform.Value(0, 0) = 1
            m_CoTransform.Value(1, 1) = -1
            m_CoTransform.Value(2, 2) = 1
            m_CoTransform.Value(3, 3) = 1

            pMtx.AppendTransform(m_CoTransform)

            ' After the co-transform is appended, the entries (1,1), (1,2) and (1,3) of row 1 are
            ' negated as well.
            pMtx.Value(1, 1) = -1D * pMtx.Value(1, 1)
            pMtx.Value(1, 2) = -1D * pMtx.Value(1, 2)
            pMtx.Value(1, 3) = -1D * pMtx.Value(1, 3)
        End If
    End Sub

    ''' <summary>
    ''' Same parent walk as GetGlobalMtrxOfShape but without mirror handling. Only the translation
    ''' of the composed matrix is returned, as the shape's global position.
    ''' </summary>
    Private Sub GetTShapeGlobalPosition(ByVal objTShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim ShapePartToParent As ICAOCommon.ICMatrix4d
        Dim pMtx As ICAOCommon.ICMatrix4d = New ICAOCommon.ICMatrix4d

        Dim shp As ICAOCommon.ICShape = New ICAOCommon.ICShape
        shp.Shape = objTShape.InstanceShape

        pMtx = shp.PositionTransform

        Dim parentTreeShape As Object

        On Error Resume Next

        parentTreeShape = objTShape
        Do
            parentTreeShape = parentTreeShape.Parent

            If parentTreeShape.InstanceShape.SystemID <> 0 Then
                If Err.Number = 0 Then
                    shp.Shape = parentTreeShape.InstanceShape
                    ShapePartToParent = shp.SizeboxToParentTransform
                    pMtx.MultiplySelfByMatrix(ShapePartToParent)
                End If
            End If

        Loop Until (parentTreeShape.InstanceShape.SystemID = 0 Or Err.Number <> 0)
        On Error GoTo 0
        ' Runs after trapping is cleared, so any failure while reading the translation reaches the
        ' caller.
        pMtx.GetTranslation(dx, dy, dz)
    End Sub

    ''' <summary>
    ''' Selects the shape on its page by its scene path. While the path is built and selected, the
    ''' shape is given a fresh GUID name so that the path cannot also match a same-named sibling.
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)

        'piccola pensata per proteggere la shape che non sia referenziata all'interno della scena.
        Dim sGuid As String = objShape.name
        ' The original name is kept in sGuid and put back once the selection has been made.
        objShape.name = Guid.NewGuid.ToString()

        Dim pathname As String = GetShapePathName(objShape)

        ' eSelect replaces the current page selection rather than adding to it.
        objShape.Page.SelectItem(pathname, IronCADCOMInterop.EyeSelectActionType.eSelect)

        objShape.name = sGuid
        objShape.Page.Update()

    End Sub

    ''' <summary>
    ''' Builds the shape's scene path as the names from the top ancestor down to the shape, joined
    ''' with carriage returns. For a part "P" under assembly "A", the result is "A" &amp; vbCr &amp;
    ''' "P". Nothing gives "".
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String

        Dim lpUtils As New ICAOCommon.SceneUtils

        Dim objShapeParent As Object = Nothing
        Dim strPathName As String = ""
        Dim lCurShapeID As Long = 0

        GetShapePathName = ""


        If objShape Is Nothing Then
            Exit Function
        End If

        strPathName = objShape.name

        objShapeParent = objShape

        ' Climbs through SceneUtils.GetShapeParent until it reaches the node whose SystemID is 0.
        ' That node's name is never added to the path.
        Do
            objShapeParent = lpUtils.GetShapeParent(objShapeParent)
            If Not objShapeParent.SystemID = 0 Then
                ' Each parent is prepended, so the top-level name ends up first.
                strPathName = objShapeParent.name & vbCr & strPathName
            End If

        Loop Until (objShapeParent.SystemID = 0)


        GetShapePathName = strPathName
        lpUtils = Nothing

    End Function

    'Conversion functions Tree Shape to ItemZ 
    '**********************************************************************************************
    Public Function XFormTShapeToIZElement(ByVal objTShape As Object) As interop.ICApiIronCAD.IZElement
        ' Maps a tree shape to the API element with the same id (tsid), looked up in the
        ' application's active document. It returns Nothing if no application object is found or
        ' any step throws.
        Dim objApp As Object = Nothing

        XFormTShapeToIZElement = Nothing
        Try
            Try
                ' Tries the ZIronCADApp property first and falls back to ZInovateApp only if
                ' reading the first one throws.
                objApp = objTShape.instanceshape.Application.ZIronCADApp
            Catch ex As Exception
                If objApp Is Nothing Then
                    objApp = objTShape.instanceshape.Application.ZInovateApp
                End If
            End Try

            ' Exit Function leaves the return value at the Nothing set above.
            If objApp Is Nothing Then Exit Function
            Dim zceApp As interop.ICApiIronCAD.IZBaseApp = objApp
            Dim zceSceneDoc As interop.ICApiIronCAD.IZSceneDoc = zceApp.ActiveDoc
            Dim zcdsUtil As interop.ICApiIronCAD.IZSceneDocUtility = zceSceneDoc
            ' The id is taken from the tree shape and resolved through the document's utility
            ' interface. The same scene document object is cast to that interface.
            Dim objTSElemtID As Long = objTShape.tsid
            Dim zcduSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = zceSceneDoc
            XFormTShapeToIZElement = zcduSceneDocUtil.GetElementById(objTSElemtID)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Finds the API element for a shape by selecting it in the page and reading the id (tsid) of
    ''' the selected tree shape. The page selection that existed before the call is saved and
    ''' re-applied afterwards.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement
        On Error GoTo 0
        ' Reading the function's own name returns its current return value, which is Nothing, so
        ' the result defaults to Nothing when no element is found.
        Dim zceSelElem As interop.ICApiIronCAD.IZElement = XformShapeToIZElement


        Dim strNameInit As String = objShape.name
        'Recupero una stringa unica per il nome della Shape
        Dim strNameTmp As String = System.Guid.NewGuid.ToString()
        ' The shape gets a temporary GUID name so that the path built next selects this shape
        ' only. The original name is put back right after the selection.
        objShape.name = strNameTmp

        Dim strPath As String = GetShapePathName(objShape)

        'verificare se non ci sono componenti già selezionate
        Dim zcslExistingSelection As Object = objShape.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eSelectedShapes)

        'seleziono la shape o componente all'interno della scena.

        objShape.Page.SelectItem(strPath, IronCADCOMInterop.EyeSelectActionType.eSelect)

        objShape.name = strNameInit

        'recupero dalla scena l'elemento
        Dim objSelection As Object = objShape.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eSelectedShapes).Item(1)

        ' Continues only if something ended up selected after the path selection.
        If objSelection Is Nothing = False Then
            Dim lID As Long = objSelection.tsid
            Dim app As Object
            ' From here on, failed late-bound calls are ignored, including those in the selection
            ' restore below.
            On Error Resume Next

            app = objShape.Application.ZIronCADApp

            If app Is Nothing Then
                app = objShape.Application.ZInovateApp
            End If

            If app Is Nothing Then
                Exit Function
            End If
            Dim zcApp As interop.ICApiIronCAD.IZBaseApp = app
            Dim zceSceneDoc As interop.ICApiIronCAD.IZSceneDoc = zcApp.ActiveDoc
            Dim zcdsUtil As interop.ICApiIronCAD.IZSceneDocUtility = zceSceneDoc

            ' A tsid of 0 or less is treated as having no element, and the result is left as
            ' Nothing.
            If lID > 0 Then
                zceSelElem = zcdsUtil.GetElementById(lID)
            End If
        End If

        'Restore initial selection
        objShape.Page.ClearSelectedItems()

        ' Re-adds each previously selected item one at a time with eAddToSelection. The collection
        ' is 1-based.
        If (zcslExistingSelection Is Nothing = False) Then
            For i As Integer = 1 To zcslExistingSelection.count
                objShape.Page.SelectItem(zcslExistingSelection.item(i), IronCADCOMInterop.EyeSelectActionType.eAddToSelection)
            Next
        End If
        Return zceSelElem
    End Function


    '****************************************************************************
    Public Function XformIZElementToTShapeUsingLookup(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        ' Resolves the element's Id through LookupTreeShape on the first child of the page's root
        ' shape. This is the lookup-based route that is slower on big assemblies.
        Dim objTShape As Object
        Dim TSElemt As Long
        Dim objPageShape As Object
        TSElemt = cIZElem.Id
        objPageShape = objPage.shape.ChildShapes.item(1)
        objTShape = objPageShape.LookupTreeShape(TSElemt)
        XformIZElementToTShapeUsingLookup = objTShape
    End Function

    ''' <summary>
    ''' Converts an element to its tree shape by making the element the only selection through the
    ''' API selection manager and then reading the page's first selected shape. The previous page
    ''' selection is saved first and re-applied at the end.
    ''' </summary>
    Public Function XformIZElementToTShapeUsingSelection(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim objPartTreeShape As Object

        ' Check the state of any selected items before clearing and hand so the selection state can be restored later
        Dim colExistingSel As Object = objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eSelectedShapes)

        ' Clear the selected items and add the new item to the selection
        Dim zcdSceneDoc As interop.ICApiIronCAD.IZSceneDoc = cIZElem.Application.ActiveDoc
        Dim SellectMgr As interop.ICApiIronCAD.IZSelectionMgr = zcdSceneDoc.SelectionMgr
        ' The selection must be emptied first so that Item(1) below is the element just added and
        ' not an earlier selection.
        SellectMgr.RemoveAllFromSelection()
        SellectMgr.AddElementToSelection(cIZElem, True)

        objPartTreeShape = objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eSelectedShapes).Item(1)

        ' Clear the selection
        objPage.ClearSelectedItems()


        ' Restore any original selected items
        If (colExistingSel Is Nothing = False) Then
            ' Restores each originally selected item one at a time with eAddToSelection. The
            ' collection is 1-based.
            For i As Integer = 1 To colExistingSel.count
                objPage.SelectItem(colExistingSel.item(i), IronCADCOMInterop.EyeSelectActionType.eAddToSelection)
            Next
        End If

        XformIZElementToTShapeUsingSelection = objPartTreeShape

    End Function

    ''' <summary>
    ''' Search-based conversion that goes through findTShapeInScene, starting from the page root's
    ''' child shapes and matching on the element's Id.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim TSElemt As Long = cIZElem.Id
        Dim objTreeShape As Object = findTShapeInScene(objPage.shape.ChildShapes, TSElemt)

        XformIZElementToTShape = objTreeShape
    End Function
    'I implemented another method for performance reasons.
    'This because lookuptreeshape is waste of time for big assemblies.
    'For this reason I used selection technique
    'spero di non dover ritornare indietro ancora !!!!!!!!!

    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        ' Depth-first, pre-order search of a 1-based COM collection for the tree shape whose TSID
        ' equals lID. Each node is tested before its children, and the first match wins. Nothing
        ' input or no match returns Nothing.
        Dim objFoundShape As Object = Nothing
        If Not pChildShapes Is Nothing Then
            For idx As Long = 1 To pChildShapes.Count
                If pChildShapes.Item(idx).TSID = lID Then
                    objFoundShape = pChildShapes.Item(idx)
                    Exit For
                Else
                    If objFoundShape Is Nothing = False Then
                        Exit For
                    End If
                End If
                ' Only assembly and part shapes are descended into. Their child shapes are
                ' searched recursively.
                If pChildShapes.Item(idx).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.eAssemblyShape Or pChildShapes.Item(idx).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.ePartShape Then
                    ' A recursive call that finds nothing sets objFoundShape back to Nothing, so
                    ' the loop moves on to the next sibling.
                    objFoundShape = findTShapeInScene(pChildShapes.Item(idx).ChildShapes, lID)
                    If objFoundShape Is Nothing = False Then
                        Exit For
                    End If
                End If
            Next
        End If
        findTShapeInScene = objFoundShape
    End Function

    ''' <summary>
    ''' Same depth-first search as findTShapeInScene, but it matches on object identity (Is) between
    ''' each node's InstanceShape and pShape instead of on an id.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        Dim objFoundShape As Object = Nothing
        If Not pChildShapes Is Nothing Then
            For idx As Long = 1 To pChildShapes.Count
                If pChildShapes.Item(idx).InstanceShape Is pShape Then
                    objFoundShape = pChildShapes.Item(idx)
                    Exit For
                Else
                    If objFoundShape Is Nothing = False Then
                        Exit For
                    End If
                End If
                If pChildShapes.Item(idx).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.eAssemblyShape Or pChildShapes.Item(idx).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.ePartShape Then
                    objFoundShape = XFormShapeToTreeShape(pChildShapes.Item(idx).ChildShapes, pShape)
                    If objFoundShape Is Nothing = False Then
                        Exit For
                    End If
                End If
            Next
        End If
        XFormShapeToTreeShape = objFoundShape
    End Function


    ''' <summary>
    ''' Returns True as soon as any top-level element, or any element nested in assemblies, is a
    ''' sheet-metal part that is unfolded and not suppressed.
    ''' </summary>
    Public Function areThereUnfoldeedParts(ByVal cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc) As Boolean
        Dim bUnfoldedPartFound As Boolean
        Dim zceChildElem As interop.ICApiIronCAD.IZElement = cIZSceneDoc.GetFirstChild()
        While Not zceChildElem Is Nothing
            bUnfoldedPartFound = searchUnfoldedParts(zceChildElem)
            If bUnfoldedPartFound Then
                Return True
            End If
            ' GetFirstChild and GetNextChild keep their iteration position on the scene document,
            ' so other child walks on the same document are not interleaved here.
            zceChildElem = cIZSceneDoc.GetNextChild()
        End While
        Return False
    End Function
    ''' <summary>
    ''' Recursive check used by areThereUnfoldeedParts. It tests the element itself and then walks
    ''' the children of assemblies only.
    ''' </summary>
    Private Function searchUnfoldedParts(ByVal cIZelem As interop.ICApiIronCAD.IZElement) As Boolean
        If Not cIZelem Is Nothing Then
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim zcec As interop.ICApiIronCAD.IZSheetMetalPart = cIZelem
                ' An unfolded part counts only when it is not suppressed, so suppressed unfolded
                ' parts do not trigger the check.
                If zcec.IsFolded = False Then
                    'se è unfolded e non è suppressa lo considero per fare il controllo dell'unfold
                    If cIZelem.GetStateStatus(interop.ICApiIronCAD.eZElementState.Z_SUPPRESSED) = False Then
                        Return True
                    End If

                End If
            End If

            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim zceChildElem As interop.ICApiIronCAD.IZElement = cIZelem.GetFirstChild()
                While Not zceChildElem Is Nothing
                    If searchUnfoldedParts(zceChildElem) Then
                        Return True
                    End If
                    ' The child iterator is held by each assembly element, so recursing into a
                    ' child assembly does not disturb this loop.
                    zceChildElem = cIZelem.GetNextChild()
                End While
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads titles from Customs\DefaultTitles.dat in the preferences folder. It returns an empty
    ''' list if the file is absent.
    ''' </summary>
    Public Function getDefaultCustomNames() As ArrayList
        Dim d_title As ArrayList
        Dim s_fileName As String
        s_fileName = GetPrefsFolder() & "\Customs\DefaultTitles.dat"
        d_title = New ArrayList
        If My.Computer.FileSystem.FileExists(s_fileName) = True Then
            Try
                ' Encoding.Default is the system ANSI code page, so the file is expected to be in
                ' that encoding, not UTF-8.
                Dim m_file As New System.IO.StreamReader(s_fileName, System.Text.Encoding.Default)
                Dim strline As String
                Do
                    strline = m_file.ReadLine
                    If strline Is Nothing Then
                        Exit Do
                    End If
                    ' Lines starting with "#" are comments. Any other line adds one entry, and an
                    ' empty line adds "".
                    If strline.StartsWith("#") = False Then

                        ' Only the first tab-separated field is kept, trimmed. For example, "Frame
                        ' A" & vbTab & "note" gives "Frame A".
                        Dim r_array As String() = strline.Split(vbTab.ToCharArray(), StringSplitOptions.None)
                        d_title.Add(r_array(0).Trim)

                    End If
                Loop While strline Is Nothing = False
                m_file.Close()
            Catch ex As Exception
                ' A read error shows the exception in a message box, and the titles collected so
                ' far are still returned.
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
        Return d_title

    End Function

    ''' <summary>
    ''' Same format and behaviour as getDefaultCustomNames, but reads the part titles from
    ''' Customs\DefaultTitlesP.dat.
    ''' </summary>
    Public Function getDefaultCustomPartNames() As ArrayList
        Dim d_title As ArrayList
        Dim s_fileName As String
        s_fileName = GetPrefsFolder() & "\Customs\DefaultTitlesP.dat"
        d_title = New ArrayList
        If My.Computer.FileSystem.FileExists(s_fileName) = True Then
            Try
                Dim m_file As New System.IO.StreamReader(s_fileName, System.Text.Encoding.Default)
                Dim strline As String
                Do
                    strline = m_file.ReadLine
                    If strline Is Nothing Then
                        Exit Do
                    End If
                    If strline.StartsWith("#") = False Then

                        Dim r_array As String() = strline.Split(vbTab.ToCharArray(), StringSplitOptions.None)
                        d_title.Add(r_array(0).Trim)

                    End If
                Loop While strline Is Nothing = False
                m_file.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
        Return d_title

    End Function

    ''' <summary>
    ''' Same format and behaviour as getDefaultCustomNames, but reads the assembly titles from
    ''' Customs\DefaultTitlesA.dat.
    ''' </summary>
    Public Function getDefaultCustomAssemblyNames() As ArrayList
        Dim d_title As ArrayList
        Dim s_fileName As String
        s_fileName = GetPrefsFolder() & "\Customs\DefaultTitlesA.dat"
        d_title = New ArrayList
        If My.Computer.FileSystem.FileExists(s_fileName) = True Then
            Try
                Dim m_file As New System.IO.StreamReader(s_fileName, System.Text.Encoding.Default)
                Dim strline As String
                Do
                    strline = m_file.ReadLine
                    If strline Is Nothing Then
                        Exit Do
                    End If
                    If strline.StartsWith("#") = False Then

                        Dim r_array As String() = strline.Split(vbTab.ToCharArray(), StringSplitOptions.None)
                        d_title.Add(r_array(0).Trim)

                    End If
                Loop While strline Is Nothing = False
                m_file.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
        Return d_title

    End Function

End Module
