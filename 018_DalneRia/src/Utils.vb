' Shared helpers for an IronCAD add-in: reading the UI language and archive folder from the
' current user's registry, plane geometry (angles, distances, arc radius, circle centre, turn
' direction, point displacement), and late-bound access to a scene shape's size box, position and
' anchor components. Scene shapes and ICApiIronCAD elements are matched through a tree-shape ID.
' XformShapeToIZElement and XFormShapeToTreeShape select the shape by a temporarily unique path
' name, and XformIZElementToTShape searches the shape tree for a matching TSID.
' getAssemblyBoundingBox walks an element tree recursively, turning each part body's local box
' into world coordinates and growing one shared array: calcAssemblyBoundingBox creates it for the
' first part and evaluateSBox widens it for every later one. All angle helpers go through Atn2 and
' report degrees in [0, 360), counted counter-clockwise from the positive x-axis.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Threading
Imports IronCADCOMInterop
Imports interop
Imports Microsoft

Partial Module Utils

    'es kann passieren, daß ein Kickstartdokument keine Konfiguration enthält
    'in diesem Fall faehrt das Kickstartdokument trotzdem im Landscapemodus hoch, egal was die eigentliche Programmkonfiguration fuer diese Einstellung festlegt
    'deshalb muss die Sprache hier noch einmal explizit gesetzt werden
    ''' <summary>
    ''' Setzt die Anwendungssprache gemaess Registry-Eintrag
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setActiveLanguage()
        ' sLang starts empty, so a missing key (OpenSubKey returns Nothing) leaves the thread
        ' culture as it is.
        Dim sLang As String = ""
        ' Every failure is swallowed, including a culture name in the registry that CultureInfo
        ' does not know, so this call never throws and the UI culture stays unchanged.
        Try
            Dim objSubKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not objSubKey Is Nothing Then
                sLang = objSubKey.GetValue("Language")
            End If
            ' Only the calling thread's UI culture changes, which is what resource lookups use;
            ' CurrentCulture, and with it number and date formatting, is not touched. An absent
            ' value comes back from GetValue as Nothing, which VB compares equal to "", so it is
            ' skipped here too.
            If sLang <> "" Then Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(sLang)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Liest aus Registry das Archivierungsverzeichnis aus
    ''' </summary>
    ''' <returns>String Archivierungsverzeichnis</returns>
    ''' <remarks></remarks>
    Function GetArchFolder() As String
        Dim sArchivFolder As String = ""
        ' The key is opened read-only (second argument False). A missing key returns "". A key
        ' without an ArchDir value yields Nothing, which VB still treats as equal to "". Unlike
        ' setActiveLanguage there is no Try, so registry access errors reach the caller.
        Dim objSubKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", False)
        If Not objSubKey Is Nothing Then
            sArchivFolder = objSubKey.GetValue("ArchDir")
        End If
        Return sArchivFolder
    End Function

    ''' <summary>
    ''' Returns a new GUID in its default 36-character hyphenated form, upper-cased.
    ''' </summary>
    Function GenerateUniqueString() As String
        Dim sGuid As String
        sGuid = System.Guid.NewGuid.ToString()
        sGuid = sGuid.ToUpper
        Return sGuid
    End Function


    ''' <summary>
    ''' Berechnet den Radius eines Kreisbogens
    ''' </summary>
    ''' <param name="dCordLen">Sehnenlänge des Kreisbogens</param>
    ''' <param name="dCordHeight">Kreispfeil des Kreisbogens</param>
    ''' <returns>double Radiuswert</returns>
    ''' <remarks></remarks>
    Public Function CalcRadiusOfArc(ByVal dCordLen As Double, ByVal dCordHeight As Double) As Double
        ' Radius from chord length c and sagitta h by angles: gQC is the slope h/(c/2), r becomes
        ' π/2 − 2·atan(gQC), and the radius is (c/2)/cos(r), rounded to three decimals. Example: c
        ' = 8, h = 2 gives gQC = 0.5, atan = 0.4636, r = 0.6435, cos r = 0.8, result 4/0.8 = 5.
        ' That matches (c²/4 + h²)/(2h) = (16 + 4)/4. A semicircle, h = c/2, gives r = 0 and the
        ' radius c/2.
        Dim r As Double
        Dim gQC As Double
        Dim tanR As Double

        'r = Kreisradius	gQC = Gegenkathete/Querschnitt	tanR = Tangens von r, da drinnen r gebraucht wird
        gQC = dCordHeight / (dCordLen / 2)
        r = Math.PI / 2 - Atan(gQC) - Atan(gQC)
        ' With h = 0, r is π/2 and cos(r) is only about 6e-17, so the result is a huge number
        ' rather than an error.
        Return Round(dCordLen / 2 / Cos(r), 3)
    End Function

    'wie ATAN2 in excel
    ''' <summary>
    ''' Ermittelt den Winkel zwischen zwei Punkten
    ''' </summary>
    ''' <param name="x">x-Koordinate</param>
    ''' <param name="y">y-Koordinate</param>
    ''' <returns>Winkel in Radiant</returns>
    ''' <remarks></remarks>
    Public Function Atn2(ByVal x As Double, ByVal Y As Double) As Single
        ' A Y of 0 is nudged to 1e-13 so |x|/|Y| never divides by zero. For x ≠ 0 the arctangent
        ' then goes to π/2 and the angle lands on the x-axis.
        If Y = 0 Then
            Y = 0.0000000000001
        End If
        ' A first-quadrant arctangent combined with the signs gives the direction of (x, Y) in
        ' radians, counter-clockwise from +x, between −π and π. Traces: (1, 1): π/4 − π/2 = −π/4,
        ' times Sign(−1) gives π/4. (0, 1): 0 − π/2, times −1 gives π/2. (0, −1): −π/2 times +1
        ' stays −π/2. (−1, 0): −π/2 − π/2 = −π, times −1 gives π. (0, 0) gives π/2. The result is
        ' narrowed to Single.
        Atn2 = ((Atan(Abs(x) / Abs(Y)) * Sign(x)) - (Math.PI / 2)) * Sign(-Y)
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Gets the angle between two points
    ' INPUT:   cP0 - Point object
    '          cP1 - Point object
    ' OUTPUT:
    ' RETURN:  double angle value
    '---------------------------------------------------------------------
    Public Function GetAngleBetweenTwoPoints(ByVal cP0 As Point, ByVal cP1 As Point) As Double
        ' Preset so that an exception caught below still returns 0.
        GetAngleBetweenTwoPoints = 0
        Try
            Dim dblAngle As Double

            ' Direction from cP0 to cP1. Identical points give Atn2(0, 0) = π/2, i.e. 90 degrees.
            dblAngle = Atn2(cP1.X - cP0.X, cP1.Y - cP0.Y)

            dblAngle = dblAngle * (180 / Math.PI)

            ' Negative angles are folded up, e.g. −90 becomes 270.
            If dblAngle < 0 Then
                dblAngle = 360 - (Math.Abs(dblAngle))
            End If

            ' A tiny negative angle can land on exactly 360.0 after the fold, and this maps it to
            ' 0, so results always stay below 360.
            If dblAngle = 360.0 Then dblAngle = 0

            GetAngleBetweenTwoPoints = dblAngle
        Catch ex As Exception
            ' If a debugger is attached it stops here. Execution then leaves the Catch and 0 is
            ' returned.
            System.Diagnostics.Debugger.Break()
        End Try
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Gets the angle between two 2D points
    ' INPUT:   cP0 - 2D Point object
    '          cP1 - 2D Point object
    ' OUTPUT:
    ' RETURN:  double angle value
    '---------------------------------------------------------------------
    Public Function GetAngleBetweenTwoPoints(ByVal cP0 As WW.Math.Point2D, ByVal cP1 As WW.Math.Point2D) As Double
        ' Same steps as the Point overload, for WW.Math.Point2D values, but an exception just
        ' returns 0.
        GetAngleBetweenTwoPoints = 0
        Try
            Dim dblAngle As Double

            dblAngle = Atn2(cP1.X - cP0.X, cP1.Y - cP0.Y)

            dblAngle = dblAngle * (180 / Math.PI)

            If dblAngle < 0 Then
                dblAngle = 360 - (Math.Abs(dblAngle))
            End If

            If dblAngle = 360.0 Then dblAngle = 0

            GetAngleBetweenTwoPoints = dblAngle
        Catch ex As Exception
        End Try
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Convert a 3D Point object to a Point object
    ' INPUT:   cPoint3D - 3D Point object
    ' OUTPUT:
    ' RETURN:  Point object
    '---------------------------------------------------------------------
    Public Function ConvPoint3D2Point(ByVal cPoint3D As WW.Math.Point3D) As Point
        ' Projects onto the XY plane by dropping Z.
        ConvPoint3D2Point = New Point(cPoint3D.X, cPoint3D.Y)
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Convert a 3D Point object to a 2D Point object
    ' INPUT:   cPoint3D - 3D Point object
    ' OUTPUT:
    ' RETURN:  Point2D object
    '---------------------------------------------------------------------
    Public Function ConvPoint3D2Point2D(ByVal cPoint3D As WW.Math.Point3D) As WW.Math.Point2D
        ConvPoint3D2Point2D = New WW.Math.Point2D(cPoint3D.X, cPoint3D.Y)
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Gets the distance between two points
    ' INPUT:   cP0 - 2D Point object
    '          cP1 - 2D Point object
    ' OUTPUT:
    ' RETURN:  double - distance
    '---------------------------------------------------------------------
    Public Function GetPointDistance(ByVal cP0 As Point, ByVal cP1 As Point) As Double
        ' Euclidean distance sqrt(dx² + dy²); e.g. (0, 0) to (3, 4) gives 5. Any exception returns
        ' 0.
        GetPointDistance = 0
        Try
            Dim dblDeltaX As Double
            Dim dblDeltaY As Double
            Dim dblDist As Double

            dblDeltaX = (cP0.X - cP1.X)
            dblDeltaY = (cP0.Y - cP1.Y)

            dblDist = Math.Sqrt(((dblDeltaX ^ 2) + (dblDeltaY ^ 2)))
            GetPointDistance = dblDist
        Catch ex As Exception
        End Try
    End Function

    '---------------------------------------------------------------------
    ' PURPOSE: Gets the distance between two 2D points
    ' INPUT:   cP0 - 2D Point object
    '          cP1 - 2D Point object
    ' OUTPUT:
    ' RETURN:  double - distance
    '---------------------------------------------------------------------
    Public Function GetPointDistance(ByVal cP0 As WW.Math.Point2D, ByVal cP1 As WW.Math.Point2D) As Double
        ' Same formula as the Point overload, for WW.Math.Point2D.
        GetPointDistance = 0
        Try
            Dim dblDeltaX As Double
            Dim dblDeltaY As Double
            Dim dblDist As Double

            dblDeltaX = (cP0.X - cP1.X)
            dblDeltaY = (cP0.Y - cP1.Y)

            dblDist = Math.Sqrt(((dblDeltaX ^ 2) + (dblDeltaY ^ 2)))
            GetPointDistance = dblDist
        Catch ex As Exception
        End Try
    End Function

    Public Function TransformPoint(ByVal cMatrix As System.Drawing.Drawing2D.Matrix, ByVal cPoint As Point) As WW.Math.Point2D
        ' Matrix.TransformPoints only takes arrays and writes the results back into them, so the
        ' point is wrapped, transformed in place and read from element 0. An upper bound of 1
        ' makes two elements; the second keeps its default value and is transformed alongside
        ' without being read.
        Dim cPoints(1) As Point
        cPoints(0) = cPoint

        cMatrix.TransformPoints(cPoints)

        ' The result is returned as a WW.Math.Point2D, not as the input Point type.
        TransformPoint = New WW.Math.Point2D(cPoints(0).X, cPoints(0).Y)
    End Function

    Public Function TransformPoint(ByVal cMatrix As System.Drawing.Drawing2D.Matrix, ByVal cPointF As PointF) As PointF
        ' Same in-place array approach as the Point overload; here the PointF result is returned
        ' as is.
        Dim cPointsF(1) As PointF
        cPointsF(0) = cPointF

        cMatrix.TransformPoints(cPointsF)

        TransformPoint = cPointsF(0)
    End Function


    ''' <summary>
    ''' Shape is untyped, so every member call below is late-bound, which Option Strict Off allows.
    ''' Item(1) takes the first size box component of the shape.
    ''' </summary>
    Public Sub InitializeSizebox(ByVal Shape)
        Dim objSizeBox
        'Set SizeBox-Variablen
        objSizeBox = Shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        ' A value of 1 hides the handles for length, width and height.
        objSizeBox.Variable(EyeSizeboxComponentVariables.triHideLengthHandles).Value = 1
        objSizeBox.Variable(EyeSizeboxComponentVariables.triHideWidthHandles).Value = 1
        objSizeBox.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 1
        objSizeBox.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triBoxAndHandles
        ' Height resizes about the anchor point; length and width resize about the opposite
        ' handle. Each of the three fixed-point variables is locked right after it is set, while
        ' the hide, display and link variables are not locked.
        objSizeBox.Variable(EyeSizeboxComponentVariables.triHeightFixedPt).Value = EyeSizeboxFixedPoints.triFixAnchorPoint
        objSizeBox.Variable(EyeSizeboxComponentVariables.triHeightFixedPt).Lock = True
        objSizeBox.Variable(EyeSizeboxComponentVariables.triLengthFixedPt).Value = EyeSizeboxFixedPoints.triFixOppositeHandle
        objSizeBox.Variable(EyeSizeboxComponentVariables.triLengthFixedPt).Lock = True
        objSizeBox.Variable(EyeSizeboxComponentVariables.triWidthFixedPt).Value = EyeSizeboxFixedPoints.triFixOppositeHandle
        objSizeBox.Variable(EyeSizeboxComponentVariables.triWidthFixedPt).Lock = True
        objSizeBox.Variable(EyeSizeboxComponentVariables.triLinkHandles).Value = EyeSizeboxLinkHandles.triNoLink
    End Sub

    ''' <summary>
    ''' Reads X, Y and Z of the shape's first position component into the ByRef arguments.
    ''' SetShapePosition writes the same three variables.
    ''' </summary>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim pos
        pos = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        X = pos.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        Y = pos.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        Z = pos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub

    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim pos
        pos = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        pos.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        pos.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        pos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Changes only Z, leaving X and Y as they are.
    ''' </summary>
    Public Sub SetShapeZPosition(ByVal shape As Object, ByVal z As Double)
        Dim pos
        pos = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        pos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Same three variables as SetShapePosition, but on the anchor component, the point that
    ''' InitializeSizebox names as the fixed point for height.
    ''' </summary>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim pos
        pos = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)

        pos.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        pos.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        pos.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>
    ''' Maps a scene shape to its ICApiIronCAD element through the selection. The shape is renamed
    ''' to a fresh GUID so its path from GetShapePathName is unique, then selected alone by that
    ''' path and renamed back. The selected tree shape's tsid is then looked up with GetElementById
    ''' in the active document. The selection present before the call is saved first and re-added at
    ''' the end.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As ICApiIronCAD.IZElement
        ' Until the Resume Next further down, errors propagate to the caller.
        On Error GoTo 0
        XformShapeToIZElement = Nothing

        Dim objTent As Object, strName As String, strSysPathName As String
        Dim strGUID As String, objSelectedItems As Object, objSelected As Object
        strName = objShape.name

        ' The GUID name keeps the path unambiguous even when sibling shapes share the shape's
        ' name. The real name is put back as soon as the selection is made.
        strGUID = System.Guid.NewGuid.ToString
        objShape.name = strGUID

        strSysPathName = GetShapePathName(objShape)

        ' Saved before the triSelectOnly call, which replaces the selection, so it can be re-added
        ' afterwards.
        objSelectedItems = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)

        objShape.Page.SelectItem(strSysPathName, EyeSelectActionType.triSelectOnly)

        objShape.name = strName

        ' Item(1) is the single tree shape just selected by path.
        objSelected = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(1)

        If Not objSelected Is Nothing Then
            Dim lTSID As Long
            Dim objApp As Object
            Dim objBaseApp As ICApiIronCAD.IZBaseApp
            Dim objDoc As ICApiIronCAD.IZSceneDoc
            Dim objSdcDoc As ICApiIronCAD.IZSceneDocUtility

            ' tsid is the ID that GetElementById below and findTShapeInScene use to link tree
            ' shapes with API elements.
            lTSID = objSelected.tsid

            ' From here errors are skipped; a failed cast or lookup leaves the result at Nothing.
            On Error Resume Next

            ' The ZIronCADApp member is tried first and ZInovateApp second. If neither is there,
            ' the function returns Nothing at once, before the selection is cleared and the saved
            ' one re-added.
            objApp = objShape.Application.ZIronCADApp
            If objApp Is Nothing Then objApp = objShape.Application.ZInovateApp

            If objApp Is Nothing Then Exit Function

            ' The same application object is used through its IZBaseApp interface to reach the
            ' active document. The document is then used through IZSceneDocUtility for the ID
            ' lookup.
            objBaseApp = objApp
            objDoc = objBaseApp.ActiveDoc
            objSdcDoc = objDoc

            ' A tsid of 0 or less leaves the result Nothing.
            If lTSID > 0 Then
                XformShapeToIZElement = objSdcDoc.GetElementById(lTSID)
            End If
        End If

        ' Removes this helper's own selection, then re-adds each saved item with triSelectAdd,
        ' walking the 1-based collection.
        objShape.Page.ClearSelectedItems()

        If Not objSelectedItems Is Nothing Then
            Dim i As Integer, iCount As Integer

            iCount = objSelectedItems.count

            For i = 1 To iCount
                objShape.Page.SelectItem(objSelectedItems.item(i), EyeSelectActionType.triSelectAdd)
            Next
        End If
    End Function

    ''' <summary>
    ''' Same select-by-unique-path sequence as XformShapeToIZElement. It returns the selected tree
    ''' shape object itself and has no error handling.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal objShape) As Object
        Dim objTent As Object, strName As String, strSysPathName As String, objSelectedItems As Object, strGUID As String
        ' The previous selection is read before the rename and re-added at the end.
        objSelectedItems = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)
        strName = objShape.name

        strGUID = System.Guid.NewGuid.ToString
        objShape.name = strGUID

        strSysPathName = GetShapePathName(objShape)

        objShape.Page.SelectItem(strSysPathName, EyeSelectActionType.triSelectOnly)

        objShape.name = strName

        ' Read after the real name is restored; the selection made by path remains in place until
        ' the clear below.
        XFormShapeToTreeShape = objShape.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(1)

        objShape.Page.ClearSelectedItems()

        If Not objSelectedItems Is Nothing Then
            Dim i As Integer, iCount As Integer

            iCount = objSelectedItems.count

            For i = 1 To iCount
                objShape.Page.SelectItem(objSelectedItems.item(i), EyeSelectActionType.triSelectAdd)
            Next
        End If
    End Function

    ''' <summary>
    ''' Reverse of XformShapeToIZElement: the element's Id is searched for among tree-shape TSIDs,
    ''' starting at the children of the page's root shape.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As ICApiIronCAD.IZElement) As Object
        Dim lID As Long

        lID = cIZElem.Id

        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, lID)

    End Function
    ''' <summary>
    ''' Depth-first search over a 1-based child collection. Each child's own TSID is checked before
    ''' descending into it, and descent happens only for children whose InstanceShape is a group
    ''' shape. The first match ends the whole search. A Nothing collection or no match gives
    ''' Nothing.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        findTShapeInScene = Nothing
        If pChildShapes Is Nothing Then Exit Function
        Dim i As Long, iCount As Long, pChildShape As Object
        iCount = pChildShapes.Count
        For i = 1 To iCount
            pChildShape = pChildShapes.Item(i)
            If pChildShape.TSID = lID Then
                findTShapeInScene = pChildShapes.Item(i)
                Exit Function
            Else
                If findTShapeInScene Is Nothing Then

                    If pChildShapes.Item(i).InstanceShape.Type = EyeShapeTypes.triGroupShape Then

                        ' Nested groups are searched the same way. A match found inside returns
                        ' straight through every recursion level.
                        findTShapeInScene = findTShapeInScene(pChildShapes.Item(i).ChildShapes, lID)

                    End If

                    If Not findTShapeInScene Is Nothing Then Exit Function
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds the selection path of a shape from its own name upward. SceneUtils.GetShapeParent is
    ''' asked for each parent in turn, and the parent's name is prepended with a carriage return as
    ''' separator. This stops at the parent whose SystemID is 0, and that shape's name is not
    ''' included. Example: shape B inside group A under the top shape gives "A" &amp; vbCr &amp;
    ''' "B". A Nothing shape gives "".
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String
        Dim cShapeUtils As New ICAOCommon.SceneUtils
        Dim objCurShape As Object = Nothing
        Dim strPathName As String = ""
        Dim strChildPathName As String = ""
        Dim lSystemID As Long = 0

        GetShapePathName = ""

        If objShape Is Nothing Then
            Exit Function
        End If

        'First get name of child (converts to system ID name)
        strPathName = objShape.name
        'Set our object to current shape
        objCurShape = objShape

        'Get parent-child relationships to build path name
        Do
            'Get parent shape, if available
            objCurShape = cShapeUtils.GetShapeParent(objCurShape)
            'See if shape parent is available
            If (objCurShape.SystemID <> 0) Then
                'Get parent name and append partial path name of childen
                strPathName = objCurShape.name & vbCr & strPathName
            End If
        Loop While objCurShape.SystemID <> 0

        'Set path name to our return value
        GetShapePathName = strPathName

        'Release shape util object
        cShapeUtils = Nothing
    End Function

    ''' <summary>
    ''' Returns the world-space box of an element and every part below it as an array. Indices 0 to
    ''' 2 hold min X, Y, Z and 3 to 5 hold max X, Y, Z. It stays Nothing when no part with a body is
    ''' reached.
    ''' </summary>
    Public Function getAssemblyBoundingBox(cIZElm As ICApiIronCAD.IZElement)

        ' vBBox must start as Nothing: calcAssemblyBoundingBox uses that to recognise the first
        ' part.
        Dim vBBox
        getAssemblyBoundingBox = Nothing
        calcAssemblyBoundingBox(cIZElm, vBBox)
        getAssemblyBoundingBox = vBBox

    End Function

    ''' <summary>
    ''' Recursive worker. For a part or sheet metal part it takes the body's local bounding box and
    ''' either creates vBBox from it or widens it. For an assembly it calls itself for each child.
    ''' vBBox is ByRef, so the ReDim for the first part reaches the caller.
    ''' </summary>
    Private Sub calcAssemblyBoundingBox(cIZelem As ICApiIronCAD.IZElement, ByRef vBBox As Object)
        Dim cIZPartElem As ICApiIronCAD.IZElement
        Dim cIZPart As ICApiIronCAD.IZPart, cIZBody As ICApiIronCAD.IZBody
        Dim vSelfBBox As Object, iValcount As Integer
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim dblXmin As Double, dblYmin As Double, dblZmin As Double
        Dim dblXmax As Double, dblYmax As Double, dblZmax As Double

        If Not cIZelem Is Nothing Then
            If (cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART) Or (cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
                cIZPart = cIZelem
                ' With Resume Next, a part whose body cannot be fetched falls through to the
                ' Nothing check and is skipped.
                On Error Resume Next
                cIZBody = Nothing
                cIZBody = cIZPart.GetBody(True)
                If cIZBody Is Nothing Then Exit Sub
                vSelfBBox = cIZBody.GetBoundingBox
                ' UBound on a vBBox that is still Nothing raises an error, which Resume Next
                ' records in Err.Number. That is how the first part is recognised. Every later
                ' part finds an array here and goes to evaluateSBox.
                iValcount = UBound(vBBox)

                If Err.Number > 0 Then
                    Dim cMatrix As New ICAOCommon.ICMatrix4d
                    Dim pVector As ICAOCommon.ICVector4d = Nothing
                    Dim pPoint1 As New ICAOCommon.ICVector4d
                    Dim pPoint2 As New ICAOCommon.ICVector4d
                    Dim adblMatrix(0 To 15) As Double
                    Dim dblAngle As Double
                    Dim dblWX1 As Double, dblWX2 As Double, dblWY1 As Double, dblWY2 As Double, dblWZ1 As Double, dblWZ2 As Double

                    ' Seven slots, 0 to 6; only 0 to 5 are filled.
                    ReDim vBBox(6)

                    ' Errors are raised normally again while the first box is transformed.
                    On Error GoTo 0

                    Dim cSceneElement As ICApiIronCAD.IZSceneElement
                    Dim cZTransfromMatrix As ICApiIronCAD.ZMathMatrix
                    cSceneElement = cIZelem
                    cZTransfromMatrix = cSceneElement.GetTransformToGlobal()

                    ' The 16 values are copied row by row: Data(i) goes to value(i \ 4, i Mod 4),
                    ' e.g. Data(7) to value(1, 3). Translation and rotation axis and angle are
                    ' then read from the matrix. Each corner below is rotated with them and then
                    ' shifted by the translation.
                    With cMatrix
                        .value(0, 0) = cZTransfromMatrix.Data(0)
                        .value(0, 1) = cZTransfromMatrix.Data(1)
                        .value(0, 2) = cZTransfromMatrix.Data(2)
                        .value(0, 3) = cZTransfromMatrix.Data(3)
                        .value(1, 0) = cZTransfromMatrix.Data(4)
                        .value(1, 1) = cZTransfromMatrix.Data(5)
                        .value(1, 2) = cZTransfromMatrix.Data(6)
                        .value(1, 3) = cZTransfromMatrix.Data(7)
                        .value(2, 0) = cZTransfromMatrix.Data(8)
                        .value(2, 1) = cZTransfromMatrix.Data(9)
                        .value(2, 2) = cZTransfromMatrix.Data(10)
                        .value(2, 3) = cZTransfromMatrix.Data(11)
                        .value(3, 0) = cZTransfromMatrix.Data(12)
                        .value(3, 1) = cZTransfromMatrix.Data(13)
                        .value(3, 2) = cZTransfromMatrix.Data(14)
                        .value(3, 3) = cZTransfromMatrix.Data(15)
                        .GetTranslation(dblX, dblY, dblZ)
                        .GetVectorAxisAndAngle(pVector, dblAngle)
                    End With
                    ' Translate the corners of the box by applying the shape's transform to get the world coords
                    ' of the box. The shape is then translated to the world position.
                    ' First point contains the min values
                    pPoint1.x = vSelfBBox(0)
                    pPoint1.y = vSelfBBox(1)
                    pPoint1.z = vSelfBBox(2)
                    pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)
                    ' The transformed local min and max corners only seed the box. After a
                    ' rotation they need not be the extremes, so the other six corners follow.
                    vBBox(0) = pPoint1.x + dblX
                    vBBox(1) = pPoint1.y + dblY
                    vBBox(2) = pPoint1.z + dblZ
                    ' Second point contains the max values
                    pPoint2.x = vSelfBBox(3)
                    pPoint2.y = vSelfBBox(4)
                    pPoint2.z = vSelfBBox(5)
                    pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
                    vBBox(3) = pPoint2.x + dblX
                    vBBox(4) = pPoint2.y + dblY
                    vBBox(5) = pPoint2.z + dblZ

                    ' The next three pairs are (max X, min Y, min Z) with (min X, max Y, max Z),
                    ' then (min X, min Y, max Z) with (max X, max Y, min Z), then (min X, max Y,
                    ' min Z) with (max X, min Y, max Z). With the first two corners these are all
                    ' eight corners of the local box, and each pair widens vBBox.
                    pPoint1.x = vSelfBBox(3)
                    pPoint1.y = vSelfBBox(1)
                    pPoint1.z = vSelfBBox(2)
                    pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)

                    dblWX1 = pPoint1.x + dblX
                    dblWY1 = pPoint1.y + dblY
                    dblWZ1 = pPoint1.z + dblZ

                    pPoint2.x = vSelfBBox(0)
                    pPoint2.y = vSelfBBox(4)
                    pPoint2.z = vSelfBBox(5)
                    pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
                    dblWX2 = pPoint2.x + dblX
                    dblWY2 = pPoint2.y + dblY
                    dblWZ2 = pPoint2.z + dblZ

                    ' Current limits and the two new corners go through getMinValue and
                    ' getMaxValue. Example: a current X range of 0 to 10 and new corners at X = −2
                    ' and 4 give −2 to 10.
                    dblXmin = getMinValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmin = getMinValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmin = getMinValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    dblXmax = getMaxValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmax = getMaxValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmax = getMaxValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    vBBox(0) = dblXmin
                    vBBox(1) = dblYmin
                    vBBox(2) = dblZmin

                    vBBox(3) = dblXmax
                    vBBox(4) = dblYmax
                    vBBox(5) = dblZmax


                    pPoint1.x = vSelfBBox(0)
                    pPoint1.y = vSelfBBox(1)
                    pPoint1.z = vSelfBBox(5)
                    pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)

                    dblWX1 = pPoint1.x + dblX
                    dblWY1 = pPoint1.y + dblY
                    dblWZ1 = pPoint1.z + dblZ

                    pPoint2.x = vSelfBBox(3)
                    pPoint2.y = vSelfBBox(4)
                    pPoint2.z = vSelfBBox(2)
                    pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
                    dblWX2 = pPoint2.x + dblX
                    dblWY2 = pPoint2.y + dblY
                    dblWZ2 = pPoint2.z + dblZ

                    dblXmin = getMinValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmin = getMinValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmin = getMinValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    dblXmax = getMaxValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmax = getMaxValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmax = getMaxValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    vBBox(0) = dblXmin
                    vBBox(1) = dblYmin
                    vBBox(2) = dblZmin

                    vBBox(3) = dblXmax
                    vBBox(4) = dblYmax
                    vBBox(5) = dblZmax

                    pPoint1.x = vSelfBBox(0)
                    pPoint1.y = vSelfBBox(4)
                    pPoint1.z = vSelfBBox(2)
                    pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)

                    dblWX1 = pPoint1.x + dblX
                    dblWY1 = pPoint1.y + dblY
                    dblWZ1 = pPoint1.z + dblZ

                    pPoint2.x = vSelfBBox(3)
                    pPoint2.y = vSelfBBox(1)
                    pPoint2.z = vSelfBBox(5)
                    pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
                    dblWX2 = pPoint2.x + dblX
                    dblWY2 = pPoint2.y + dblY
                    dblWZ2 = pPoint2.z + dblZ

                    dblXmin = getMinValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmin = getMinValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmin = getMinValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    dblXmax = getMaxValue(vBBox(0), vBBox(3), dblWX1, dblWX2)
                    dblYmax = getMaxValue(vBBox(1), vBBox(4), dblWY1, dblWY2)
                    dblZmax = getMaxValue(vBBox(2), vBBox(5), dblWZ1, dblWZ2)

                    vBBox(0) = dblXmin
                    vBBox(1) = dblYmin
                    vBBox(2) = dblZmin

                    vBBox(3) = dblXmax
                    vBBox(4) = dblYmax
                    vBBox(5) = dblZmax

                Else
                    ' Every part after the first: its box is transformed and merged into the
                    ' existing array.
                    evaluateSBox(cIZelem, vBBox, vSelfBBox)
                End If
                On Error GoTo 0
            End If
            ' Checked separately from the part branch. Only assemblies recurse; parts are leaves
            ' here.
            If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                cIZPartElem = cIZelem.GetFirstChild()
                ' Children come from GetFirstChild and GetNextChild on the assembly. Each child,
                ' part or sub-assembly, runs through this routine with the same shared vBBox.
                While Not cIZPartElem Is Nothing
                    'Recursion das selber macht!
                    calcAssemblyBoundingBox(cIZPartElem, vBBox)
                    cIZPartElem = cIZelem.GetNextChild()
                End While
            End If

        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Merges one more part's box into an existing array. It uses the same matrix copy and
    ''' rotate-then-translate as the first-part branch, comparing all eight corners in four opposite
    ''' pairs against the current limits. vBSBoxAss is ByVal, but it holds a reference to the array,
    ''' so the element writes are seen by the caller.
    ''' </summary>
    Private Sub evaluateSBox(cIZElm As ICApiIronCAD.IZElement, ByVal vBSBoxAss As Object, ByVal vBSBoxPart As Object)

        Dim cMatrix As New ICAOCommon.ICMatrix4d
        Dim pVector As ICAOCommon.ICVector4d = Nothing
        Dim pPoint1 As New ICAOCommon.ICVector4d
        Dim pPoint2 As New ICAOCommon.ICVector4d
        Dim cMathUtility As ICApiIronCAD.IZMathUtility
        Dim cSceneElement As ICApiIronCAD.IZSceneElement
        Dim cZTransfromMatrix As ICApiIronCAD.ZMathMatrix
        Dim adblMatrix(0 To 15) As Double
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim dblAngle As Double

        cMathUtility = cIZElm.Application
        cSceneElement = cIZElm
        cZTransfromMatrix = cSceneElement.GetTransformToGlobal()

        With cMatrix
            .value(0, 0) = cZTransfromMatrix.Data(0)
            .value(0, 1) = cZTransfromMatrix.Data(1)
            .value(0, 2) = cZTransfromMatrix.Data(2)
            .value(0, 3) = cZTransfromMatrix.Data(3)
            .value(1, 0) = cZTransfromMatrix.Data(4)
            .value(1, 1) = cZTransfromMatrix.Data(5)
            .value(1, 2) = cZTransfromMatrix.Data(6)
            .value(1, 3) = cZTransfromMatrix.Data(7)
            .value(2, 0) = cZTransfromMatrix.Data(8)
            .value(2, 1) = cZTransfromMatrix.Data(9)
            .value(2, 2) = cZTransfromMatrix.Data(10)
            .value(2, 3) = cZTransfromMatrix.Data(11)
            .value(3, 0) = cZTransfromMatrix.Data(12)
            .value(3, 1) = cZTransfromMatrix.Data(13)
            .value(3, 2) = cZTransfromMatrix.Data(14)
            .value(3, 3) = cZTransfromMatrix.Data(15)
            .GetTranslation(dblX, dblY, dblZ)
            .GetVectorAxisAndAngle(pVector, dblAngle)
        End With

        ' Translate the corners of the box by applying the shape's transform to get the world coords
        ' of the box. The shape is then translated to the world position.

        ' First point contains the min values
        Dim dblWX1 As Double, dblWX2 As Double, dblWY1 As Double, dblWY2 As Double, dblWZ1 As Double, dblWZ2 As Double
        ' Min and max are recomputed after each pair and written back, so every later pair
        ' compares against limits that already include the earlier corners.
        Dim dblXmin As Double, dblYmin As Double, dblZmin As Double
        Dim dblXmax As Double, dblYmax As Double, dblZmax As Double
        pPoint1.x = vBSBoxPart(0)
        pPoint1.y = vBSBoxPart(1)
        pPoint1.z = vBSBoxPart(2)
        pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX1 = pPoint1.x + dblX
        dblWY1 = pPoint1.y + dblY
        dblWZ1 = pPoint1.z + dblZ
        ' Second point contains the max values
        pPoint2.x = vBSBoxPart(3)
        pPoint2.y = vBSBoxPart(4)
        pPoint2.z = vBSBoxPart(5)
        pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX2 = pPoint2.x + dblX
        dblWY2 = pPoint2.y + dblY
        dblWZ2 = pPoint2.z + dblZ

        ' The first pair (local min and max corners) is merged into the existing assembly box
        ' rather than replacing it.
        dblXmin = getMinValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmin = getMinValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmin = getMinValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        dblXmax = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmax = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmax = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        vBSBoxAss(0) = dblXmin
        vBSBoxAss(1) = dblYmin
        vBSBoxAss(2) = dblZmin
        vBSBoxAss(3) = dblXmax
        vBSBoxAss(4) = dblYmax
        vBSBoxAss(5) = dblZmax

        ' The remaining three pairs cover the other six corners of the local box, in the same
        ' order as in calcAssemblyBoundingBox.
        pPoint1.x = vBSBoxPart(3)
        pPoint1.y = vBSBoxPart(1)
        pPoint1.z = vBSBoxPart(2)
        pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX1 = pPoint1.x + dblX
        dblWY1 = pPoint1.y + dblY
        dblWZ1 = pPoint1.z + dblZ
        pPoint2.x = vBSBoxPart(0)
        pPoint2.y = vBSBoxPart(4)
        pPoint2.z = vBSBoxPart(5)
        pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX2 = pPoint2.x + dblX
        dblWY2 = pPoint2.y + dblY
        dblWZ2 = pPoint2.z + dblZ

        dblXmin = getMinValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmin = getMinValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmin = getMinValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        dblXmax = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmax = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmax = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        vBSBoxAss(0) = dblXmin
        vBSBoxAss(1) = dblYmin
        vBSBoxAss(2) = dblZmin
        vBSBoxAss(3) = dblXmax
        vBSBoxAss(4) = dblYmax
        vBSBoxAss(5) = dblZmax

        pPoint1.x = vBSBoxPart(0)
        pPoint1.y = vBSBoxPart(1)
        pPoint1.z = vBSBoxPart(5)
        pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX1 = pPoint1.x + dblX
        dblWY1 = pPoint1.y + dblY
        dblWZ1 = pPoint1.z + dblZ
        pPoint2.x = vBSBoxPart(3)
        pPoint2.y = vBSBoxPart(4)
        pPoint2.z = vBSBoxPart(2)
        pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX2 = pPoint2.x + dblX
        dblWY2 = pPoint2.y + dblY
        dblWZ2 = pPoint2.z + dblZ

        dblXmin = getMinValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmin = getMinValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmin = getMinValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        dblXmax = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmax = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmax = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        vBSBoxAss(0) = dblXmin
        vBSBoxAss(1) = dblYmin
        vBSBoxAss(2) = dblZmin
        vBSBoxAss(3) = dblXmax
        vBSBoxAss(4) = dblYmax
        vBSBoxAss(5) = dblZmax

        pPoint1.x = vBSBoxPart(0)
        pPoint1.y = vBSBoxPart(4)
        pPoint1.z = vBSBoxPart(2)
        pPoint1.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX1 = pPoint1.x + dblX
        dblWY1 = pPoint1.y + dblY
        dblWZ1 = pPoint1.z + dblZ
        pPoint2.x = vBSBoxPart(3)
        pPoint2.y = vBSBoxPart(1)
        pPoint2.z = vBSBoxPart(5)
        pPoint2.RotateAboutArbitraryAxis(pVector, dblAngle)
        dblWX2 = pPoint2.x + dblX
        dblWY2 = pPoint2.y + dblY
        dblWZ2 = pPoint2.z + dblZ

        dblXmin = getMinValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmin = getMinValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmin = getMinValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        dblXmax = getMaxValue(vBSBoxAss(0), vBSBoxAss(3), dblWX1, dblWX2)
        dblYmax = getMaxValue(vBSBoxAss(1), vBSBoxAss(4), dblWY1, dblWY2)
        dblZmax = getMaxValue(vBSBoxAss(2), vBSBoxAss(5), dblWZ1, dblWZ2)

        vBSBoxAss(0) = dblXmin
        vBSBoxAss(1) = dblYmin
        vBSBoxAss(2) = dblZmin
        vBSBoxAss(3) = dblXmax
        vBSBoxAss(4) = dblYmax
        vBSBoxAss(5) = dblZmax

    End Sub

    ''' <summary>
    ''' Smallest of four values; ties keep the earlier one. The parameters are untyped, so the
    ''' comparisons are late-bound on whatever values are passed.
    ''' </summary>
    Private Function getMinValue(dblV1, dblV2, dblV3, dblV4) As Double
        getMinValue = dblV1
        If getMinValue > dblV2 Then getMinValue = dblV2
        If getMinValue > dblV3 Then getMinValue = dblV3
        If getMinValue > dblV4 Then getMinValue = dblV4
    End Function

    ''' <summary>
    ''' Largest of four values, under the same rules as getMinValue.
    ''' </summary>
    Private Function getMaxValue(dblV1, dblV2, dblV3, dblV4) As Double
        getMaxValue = dblV1
        If getMaxValue < dblV2 Then getMaxValue = dblV2
        If getMaxValue < dblV3 Then getMaxValue = dblV3
        If getMaxValue < dblV4 Then getMaxValue = dblV4
    End Function

    ''' <summary>
    ''' 3D distance without error handling; e.g. (0, 0, 0) to (1, 2, 2) gives 3.
    ''' </summary>
    Public Function GetPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
        Dim dblDeltaX As Double
        Dim dblDeltaY As Double
        Dim dblDeltaZ As Double
        Dim dblDist As Double

        dblDeltaX = (dblX1 - dblX2)
        dblDeltaY = (dblY1 - dblY2)
        dblDeltaZ = (dblZ1 - dblZ2)

        dblDist = Math.Sqrt(((dblDeltaX ^ 2) + (dblDeltaY ^ 2) + (dblDeltaZ ^ 2)))
        GetPointDistance = dblDist
    End Function

    Public Sub swapPoint(ByRef p1 As WW.Math.Point2D, ByRef p2 As WW.Math.Point2D)
        ' A copy of p1 is kept because p1 is overwritten before p2 gets its value.
        Dim dpoint As New WW.Math.Point2D(p1)
        p1 = p2
        p2 = dpoint
    End Sub

    ''' <summary>
    ''' Centre of the circle through three points, from the slopes m0 of chord p1–p2 and m1 of chord
    ''' p2–p3. The points are ByVal, so the swaps only reorder the local copies. When a slope cannot
    ''' be formed or both slopes are 0, a default-constructed Point2D is returned.
    ''' </summary>
    Public Function GetCenter(ByVal p1 As WW.Math.Point2D, ByVal p2 As WW.Math.Point2D, ByVal p3 As WW.Math.Point2D) As WW.Math.Point2D
        Dim iOK As Boolean = True

        ' A vertical or horizontal first chord is avoided by swapping p2 and p3. A vertical second
        ' chord is then avoided by swapping p1 and p2.
        If p1.X = p2.X Or p1.Y = p2.Y Then
            swapPoint(p2, p3)
        End If

        If p2.X = p3.X Then
            swapPoint(p1, p2)
        End If

        Dim m0 As Double
        If Not (p1.X = p2.X) Then
            m0 = (p2.Y - p1.Y) / (p2.X - p1.X)
        Else
            iOK = False
        End If

        Dim m1 As Double
        If Not (p2.X = p3.X) Then
            m1 = (p3.Y - p2.Y) / (p3.X - p2.X)
        Else
            iOK = False
        End If

        ' Both chords horizontal.
        If m0 = 0 And m1 = 0 Then
            iOK = False
        End If

        If iOK = True Then
            Dim x As Double
            ' Intersection of the two perpendicular bisectors, solved for x. Example: p1 = (0, 1),
            ' p2 = (1, 0), p3 = (0, −1) gives m0 = −1 and m1 = 1, so x = (−2 + 1 + 1)/4 = 0.
            x = (m0 * m1 * (p1.Y - p3.Y) + m1 * (p1.X + p2.X) - m0 * (p2.X + p3.X)) / (2 * (m1 - m0))
            Dim y As Double
            ' y comes from the bisector of a chord whose slope is not 0, since that bisector's
            ' slope −1/m needs m ≠ 0. In the example y = −(0 − 0.5)/(−1) + 0.5 = 0, so the centre
            ' is (0, 0).
            If Not (m0 = 0) Then
                y = (-(x - (p1.X + p2.X) / 2) / m0) + (p1.Y + p2.Y) / 2
            Else
                y = (-(x - (p2.X + p3.X) / 2) / m1) + (p2.Y + p3.Y) / 2
            End If

            Dim dpkt As WW.Math.Point2D
            dpkt = New WW.Math.Point2D(x, y)

            GetCenter = dpkt
        Else
            GetCenter = New WW.Math.Point2D()
        End If
    End Function

    ''' <summary>
    ''' Sign of the cross product of (cVec1 − cVec2) and (cVec3 − cVec2), with cVec2 as the vertex.
    ''' Zero or positive gives True, so collinear points count as True. Example: (1, 0), (0, 0), (0,
    ''' 1) gives 1·1 − 0·0 = 1, True.
    ''' </summary>
    Public Function ArePointsClockwise(ByVal cVec1 As WW.Math.Point2D, ByVal cVec2 As WW.Math.Point2D, ByVal cVec3 As WW.Math.Point2D) As Boolean
        Dim dx1 As Double, dy1 As Double
        Dim dx2 As Double, dy2 As Double

        ArePointsClockwise = False

        dx1 = cVec1.X - cVec2.X
        dy1 = cVec1.Y - cVec2.Y

        dx2 = cVec3.X - cVec2.X
        dy2 = cVec3.Y - cVec2.Y

        If (((dx1 * dy2) - (dy1 * dx2)) >= 0) Then
            ArePointsClockwise = True
        End If
    End Function

    ''' <summary>
    ''' Same angle rules as the point overloads, from raw coordinates and without error handling;
    ''' e.g. (0, 0) to (0, −5) gives 270.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal dx0 As Double, ByVal dy0 As Double, ByVal dx1 As Double, ByVal dy1 As Double) As Double
        Dim dblAngle As Double
        dblAngle = Atn2(dx1 - dx0, dy1 - dy0)
        dblAngle = dblAngle * (180 / Math.PI)
        If dblAngle < 0 Then
            dblAngle = 360 - (Math.Abs(dblAngle))
        End If
        If dblAngle = 360.0 Then dblAngle = 0
        GetAngleBetweenTwoPoints = dblAngle
    End Function

    ''' <summary>
    ''' Result comes back in dXDest and dYDest.
    ''' </summary>
    Public Sub MovePointAtDistanceAndAngle(ByVal dxStart As Double, ByVal dyStart As Double, ByVal dblDist As Double, ByVal dblAngle As Double, ByRef dXDest As Double, ByRef dYDest As Double)

        ' A negative angle becomes its magnitude plus 180: −30 becomes 210, −90 becomes 270.
        ' Positive angles, even above 360, pass unchanged, since cos and sin accept them.
        If dblAngle < 0 Then
            dblAngle = Math.Abs(dblAngle) + 180
        End If
        ' NOTE: 0 Degrees is to the right of the origin(east) and values increase counter clockwise
        'Bem: Wenn Winkel >  90 Grad ist (entspricht cos(x) < 0) dann ist die neue x-koordinate kleiner als die perkations koordinate
        '       Wenn Winkel < 180 grad (->sin(x) > 0) dann ist die neue y-koordinate grösser als die perkations koordinate
        '       Umgekehrt ist es auch wichtig zu wissen, dass Winkel der Masse 90 bis 360 grad die neu x-koordinate vergrössern und Winkelmasse
        '       0 - 180 Grad die y-Koordinate vergrössern
        On Error Resume Next
        ' Degrees to radians, then a polar offset from the start. Example: start (1, 1), distance
        ' 10, angle 90 gives (1, 11) up to a rounding error near 1e-15 in X.
        dXDest = dxStart + (dblDist * System.Math.Cos(dblAngle * Math.PI / 180))
        dYDest = dyStart + (dblDist * System.Math.Sin(dblAngle * Math.PI / 180))
        On Error GoTo 0
    End Sub
End Module
