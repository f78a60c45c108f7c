Option Explicit On

Imports System.Math
Imports ICAOCommon.ICVector3d
Imports interop
Imports IronCADCOMInterop
Imports IPROMain.IPROMain
Imports IPROGetICOpenDialogs


#Region "Namespace Ixtavan Class HoleUtils"
Friend Module HoleUtils

	''' <summary>
	''' Returns the first element hit by a ray from the part's origin that is not the part
	''' itself and interferes with it. Returns Nothing if neither application object is found or
	''' no hit interferes.
	''' </summary>
	Public Function FindElementToDrill(ByVal objShapeGallelin As Object, ByVal cIZElemGallelin As ICApiIronCAD.IZElement) As ICApiIronCAD.IZElement

		' ---- PREREQ:	A part is created on a face of the cone, inherits the rotation (of the face).
		' ---- THEN:	The down vector of the part is in the direction of drilling the hole.

		Dim cIZElemSceneGallelin As ICApiIronCAD.IZSceneElement = cIZElemGallelin
		Dim cIZMtxToGlob As ICApiIronCAD.ZMathMatrix = cIZElemSceneGallelin.GetTransformToGlobal()

		Dim cIZMathPointCenterOfHead As ICApiIronCAD.ZMathPoint			'Origin that ray will be shot from - center of the head.
		Dim cIZMathVectorDown As ICApiIronCAD.ZMathVector				'Direction of the ray - down vector of the new created part.

		Dim dblOriginX As Double, dblOriginY As Double, dblOriginZ As Double, dblPartAngle As Double


		'Project down vector into x-y-z space in global to get direction (points down, copied from new part), 
		'use origin to shoot ray to collide with next part.
		Dim cICMtxPart As ICAOCommon.ICMatrix4d = GetMatrix4dFromArray(cIZMtxToGlob.Data, objShapeGallelin.page)
		Dim cICVect4Axe As ICAOCommon.ICVector4d = Nothing

		cICMtxPart.GetVectorAxisAndAngle(cICVect4Axe, dblPartAngle)
		cICMtxPart.GetTranslation(dblOriginX, dblOriginY, dblOriginZ)

		Dim cICVect4DownVect As New ICAOCommon.ICVector4d
		cICVect4DownVect.SetPosition(1, 0, 0)
		' The local X axis (1,0,0), rotated by the part's axis and angle, gives the drilling
		' direction in global space.
		cICVect4DownVect.RotateAboutArbitraryAxis(cICVect4Axe, dblPartAngle)

		Dim cIZMathUtility As ICApiIronCAD.IZMathUtility							'utility to make point and vector


		'---- RAY TEST FOR SELECTING ELEMENT ---- RAY_TEST

		On Error Resume Next
		cIZMathUtility = objShapeGallelin.page.Application.ZIronCADApp
		If cIZMathUtility Is Nothing Then cIZMathUtility = objShapeGallelin.Page.Application.ZInovateApp
		If cIZMathUtility Is Nothing Then Exit Function

		Dim dblXYZ(0 To 3) As Double			'Temporary location holder for coordinates.
		dblXYZ(0) = dblOriginX : dblXYZ(1) = dblOriginY : dblXYZ(2) = dblOriginZ
		' The point is seeded from the page-unit array, then set to the origin in the API's unit
		' (metres), the unit the ray test takes.
		cIZMathPointCenterOfHead = cIZMathUtility.CreateMathPoint(dblXYZ)
		cIZMathPointCenterOfHead.X = ConvertFromPageUnitToUnit(objShapeGallelin.page, dblOriginX, ICAOCommon.UnitUtils.ICUnit.icLengthMM)
		cIZMathPointCenterOfHead.Y = ConvertFromPageUnitToUnit(objShapeGallelin.page, dblOriginY, ICAOCommon.UnitUtils.ICUnit.icLengthMM)
		cIZMathPointCenterOfHead.Z = ConvertFromPageUnitToUnit(objShapeGallelin.page, dblOriginZ, ICAOCommon.UnitUtils.ICUnit.icLengthMM)

		' Reuses the coordinate array only to create the vector; its components are replaced
		' next.
		cIZMathVectorDown = cIZMathUtility.CreateMathVector(dblXYZ)
		cIZMathVectorDown.X = cICVect4DownVect.X
		cIZMathVectorDown.Y = cICVect4DownVect.Y
		cIZMathVectorDown.Z = cICVect4DownVect.Z


		Dim cIZBaseApp As ICApiIronCAD.IZBaseApp
		On Error Resume Next
		cIZBaseApp = objShapeGallelin.page.Application.ZIronCADApp
		If cIZBaseApp Is Nothing Then cIZBaseApp = objShapeGallelin.Page.Application.ZInovateApp
		If cIZBaseApp Is Nothing Then Exit Function

		Dim cIZSceneDoc As ICApiIronCAD.IZSceneDoc
		Dim cIZSceneDocUtilityCIZElem As ICApiIronCAD.IZSceneDocUtility
		Dim pRayTestResults As ICApiIronCAD.IZArray
		Dim cIZRayTestContext As New ICApiIronCAD.ZRayTestContext	 'Create context object
		Dim cIZRayTestResult As ICApiIronCAD.IZRayTestResult

		Dim cIZSceneElem As ICApiIronCAD.IZElement, blnInter As Boolean
		Dim cIZPart As ICApiIronCAD.IZPart				'Use new part to check interference.
		Dim pNumbers As ICApiIronCAD.IZArray

		' From here until the hit loop, COM errors are raised to the caller instead of being
		' skipped.
		On Error GoTo 0

		cIZSceneDoc = cIZBaseApp.ActiveDoc
		cIZSceneDocUtilityCIZElem = cIZSceneDoc			 'Use the Scene documents utility object

		'---- SETTING RAY INFO.  WILL HIT a LOT OF ELEMENTS  ---
		'---- POTENTIALLY HUNDREDS.
		cIZRayTestContext.MaxHitNumber = 500			' Set the number of Hits
		cIZRayTestContext.RayDirection = cIZMathVectorDown			' Set the ray direction
		cIZRayTestContext.RayPoint = cIZMathPointCenterOfHead			' Set the origin of the ray
		cIZRayTestContext.RayRadius = 0.001			' Set the radius of the ray
		cIZRayTestContext.RayTestRequestTypes = 22

		' The element must support IZPart, because CheckInterference is called on it.
		cIZPart = cIZElemGallelin
		pRayTestResults = cIZSceneDocUtilityCIZElem.RayTest(cIZRayTestContext)

		Dim i As Long, lngNumbers As Long
		lngNumbers = 0
		If pRayTestResults IsNot Nothing Then
			' Errors from Count, Get and CheckInterference are ignored. If Count fails,
			' lngNumbers stays 0 and no hit is processed.
			On Error Resume Next
			pRayTestResults.Count(lngNumbers)
			'----  PROCESS ALL HITS ON THIS RAY TEST
			For i = 0 To lngNumbers - 1
				pRayTestResults.Get(i, cIZRayTestResult)
				'--- RAY TEST RESULTS :  Get ELEMENT comp from the hit result
				If cIZRayTestResult IsNot Nothing Then
					cIZSceneElem = cIZRayTestResult.HitElement
					If cIZSceneElem IsNot Nothing Then
						' The ray starts inside the new part, so the part's own hits are
						' skipped.
						If cIZSceneElem.Id <> cIZElemGallelin.Id Then
							Debug.Print(cIZSceneElem.Name)
							'Check interference of the part and the hit element.
							cIZPart.CheckInterference(cIZSceneElem, blnInter, pNumbers)
							' Hits are taken in the order RayTest returns them, and the first
							' interfering one wins.
							If blnInter Then
								FindElementToDrill = cIZSceneElem
								Exit For			' BEST HOLE TO DRILL
							End If
						End If
					End If
				End If
			Next
		End If

	End Function

	''' <summary>
	''' Recurses through assemblies and reference parts. It appends to the caller's collection
	''' without clearing it, and does nothing when pChildShapes is Nothing.
	''' </summary>
	Public Sub getCollectionOfHolesUsingID(pChildShapes As Object, lID As Long, objHoleCollection As Collection)

		Dim j As Integer
		If pChildShapes IsNot Nothing Then
			For j = 1 To pChildShapes.Count 'one based
				'Regular CAD Part
				If pChildShapes.Item(j).InstanceShape.Type = EyeShapeTypes.Eye_1StChild Or pChildShapes.Item(j).InstanceShape.Type = EyeShapeTypes.eAssembly Then
					getCollectionOfHolesUsingID(pChildShapes.Item(j).ChildShapes, lID, objHoleCollection)
					'Reference CAD Part 
				ElseIf pChildShapes.Item(j).InstanceShape.Type = EyeShapeTypes.Eye_Reference Then
					getCollectionOfHolesUsingID(pChildShapes.Item(j).ChildShapes, lID, objHoleCollection)
					'Regular IPRO PMAC Part 
				ElseIf pChildShapes.Item(j).InstanceShape.Type > 0 Then
					'Check if Variables has HoleGallelin
					If pChildShapes.Item(j).InstanceShape.Components(EyeShapeComponentTypes.Eye_Component_Variables).Count > 0 Then
						'Variable Component Exists
						Dim objVariableComp As Object
						' Only the first variables component is read for the tag.
						objVariableComp = pChildShapes.Item(j).InstanceShape.Components(EyeShapeComponentTypes.Eye_Component_Variables).Item(1) 'ONE BASED
						If objVariableComp.Variable(EyeVariableComponentVariables.Eye_vComponent_VariableType_Heading, 0).value = "IronPRO" _
						   And objVariableComp.Variable(EyeVariableComponentVariables.Eye_vComponent_VariableType_Heading, 1).value = "HSeeger" Then
							' The ring's Id is stored in property slot 2 (SetHollowData) of
							' the tagged component.
							If objVariableComp.Variable(EyeVariableComponentVariables.eComponentPropertyVariable, 2).value = lID Then
								objHoleCollection.Add(pChildShapes.Item(j).InstanceShape, )
							End If
						End If
					End If
				End If	'Regular Part Type
			Next
		End If
	End Sub

	''' <summary>
	''' mtx must hold at least 16 values, with the translation in elements 12 to 14.
	''' </summary>
	Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
		Dim Mtx33(0 To 3, 0 To 3) As Double		' This is a 4x4 Matrix
		Dim cUnit As New ICAOCommon.UnitUtils, cMtx As New ICAOCommon.ICMatrix4d
		cUnit.Page = objPage
		' Create a matlib friendly 4x4 matrix from a interop returned array
		Mtx33(0, 0) = mtx(0)
		Mtx33(0, 1) = mtx(1)
		Mtx33(0, 2) = mtx(2)
		Mtx33(0, 3) = mtx(3)

		Mtx33(1, 0) = mtx(4)
		Mtx33(1, 1) = mtx(5)
		Mtx33(1, 2) = mtx(6)
		Mtx33(1, 3) = mtx(7)

		Mtx33(2, 0) = mtx(8)
		Mtx33(2, 1) = mtx(9)
		Mtx33(2, 2) = mtx(10)
		Mtx33(2, 3) = mtx(11)

		' Only the translation row is converted, from the API's unit (metres, as
		' GetTransformToGlobal gives it) to page units; the rotation entries are copied unchanged.
		Mtx33(3, 0) = cUnit.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.icLengthMM, ICAOCommon.UnitUtils.ICUnit.icLengthInches)
		Mtx33(3, 1) = cUnit.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.icLengthMM, ICAOCommon.UnitUtils.ICUnit.icLengthInches)
		Mtx33(3, 2) = cUnit.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.icLengthMM, ICAOCommon.UnitUtils.ICUnit.icLengthInches)
		Mtx33(3, 3) = mtx(15)

		' Ge the matlib friendly 4x4 matrix into an object (matlib) 
		cMtx.SetMatrix(Mtx33)

		' Return the matlib object
		Return cMtx

	End Function

End Module
#End Region
