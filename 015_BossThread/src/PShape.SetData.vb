Option Strict Off
Option Explicit On

Imports IronCADCOMInterop
Imports ICAOCommon
Imports IPROMain

Imports IPROMain.IPROSupportedSolidWorksStandards


Partial Public Class PShape
	Inherits IC2DProjectedThreads

	'm_dblD Holds the value of the Thread diameters

	'm_dblL holds the thread lengths , useful for the solidworks complex threads

	'm_dblP Holds the user pitch of the thread


	'm_intSm This is flag to advice if pitch is metric (1) or inches (0)


	'm_iThreadType Holds the type of the thread's standard


	'm_strThreadDiam Holds a string for the thread name to be showed in the callout


	'm_bPInCallout Flag for showing pitch in callout


	'm_bHInCallout Flag for showing height in callout


	'm_bCallout Flag for dedicated callout for the thread


	'm_strCallout Holds the custom callout string


	'm_objIShape Holds the actual solid data


	
	'm_dLenRunOut Holds the value for the lenght for the run out feature


	'm_dDiamRunOut Holds the value for the diameter for the run out feature


	'm_dR Holds the value for the radius for the run out feature

	'm_objRunOutIShape Holds the profile for the run out feature

	'm_bIsImperial is a flag for Imperial or Metric 

	'm_strThreadLabel is a string with spaces removed (for solidworks)

	'm_iUnitLenght as in IPRO def.



	'*********************************************************************************************************
	Private Function CreaRunOut() As Boolean
		
		' The size box is half the diameter across and the run-out length high.
		Utils.InitializeSizebox(m_objRunOutIShape, m_dblD / 2, m_dblD / 2, m_dLenRunOut)
		''first get the box profile
		Dim objBoxProf As Object
		objBoxProf = m_objRunOutIShape.Components(EyeShapeComponentTypes.EyeProfile).Item(1).profile
		Dim dLen As Double
		Dim dch As Double

		' The top of the profile stops 10% of a pitch short of the full diameter. For example,
		' P=1.5 gives 0.15, so it ends at radius 4.925 for D=10.
		dLen = 0.1 * m_dblP
		' The radial step times tan(45°), which is 1, gives a 45° chamfer as tall as it is deep.
		' For example, D=10 and run-out diameter 8 give dch=1.
		dch = (m_dblD - m_dDiamRunOut) / 2 * Math.Tan(Math.PI / 4)

		' The profile runs from the axis out past the run-out radius by R, arcs in to that radius,
		' climbs to the chamfer start, chamfers outward to the top, then returns to the axis.
		With objBoxProf.Components(CType(3, EyeShapeComponentTypes)).Add
			.SetStartPoint(0, 0)
			.AddLineTo(m_dDiamRunOut / 2 + m_dR, 0)
			.AddArcTo(m_dDiamRunOut / 2, m_dR, 0.2)
			.AddLineTo(m_dDiamRunOut / 2, m_dLenRunOut - dch)
			.AddLineTo((m_dblD - dLen) / 2, m_dLenRunOut)
			.AddLineTo(0, m_dLenRunOut)
			.AddFilletAt(4, m_dR)
		End With
		m_objRunOutIShape.Update
		m_objRunOutIShape.ResetSizeBox
		Dim vvar As Object
		vvar = m_objRunOutIShape.Components(EyeShapeComponentTypes.EyeVariable).Item(1)
		vvar.Variable(EyeSolidComponentVariables.eyeSolidComponentVariables_SolidType).Value = EyeActivatedEditHandles.eyeEditHandle_0
		CreaRunOut = True
	End Function

	Private Sub SetShapeBehavior(ByVal objIShape As Object)
	Dim objBehav As Object
		'set shape behavior
		If objIShape.Components(EyeShapeComponentTypes.EyeBehavior).Count = 0 Then
			objBehav = objIShape.Components(EyeShapeComponentTypes.EyeBehavior).Add
		Else
			objBehav = objIShape.Components(EyeShapeComponentTypes.EyeBehavior).Item(1)
		End If
		objBehav.Variable(eyeBehaviorComponentVariables_Type).Value = 4
		objBehav.Variable(eyeBehaviorComponentVariables_Asked).Value = eyeActions_doNotCompleteAction
		objBehav.Variable(eyeBehaviorComponentVariables_Resolve).Value = eyeActions_doNotCompleteAction
		
		'set add on behavior
		Dim objAddOn As Object
		If objIShape.Components(EyeShapeComponentTypes.EyeAddOn).Count = 0 Then
			objAddOn = objIShape.Components(EyeShapeComponentTypes.EyeAddOn).Add
		Else
			objAddOn = objIShape.Components(EyeShapeComponentTypes.EyeAddOn).Item(1)
		End If
		' This ties the shape to this add-on's class ID through the add-on component.
		objAddOn.Variable(eyeAddOn_guid).Value = CLASS_ID
		
	End Sub
	
	Private Sub SetData()
	
		Dim objData As Object
		If m_objIShape.Components(EyeShapeComponentTypes.eyeData).Count = 0 Then
			objData = m_objIShape.Components(EyeShapeComponentTypes.eyeData).Add
		Else
			objData = m_objIShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
		End If

		objData.Variable(eyeDataVariable_Application, 0).Value = "IronPRO"
		objData.Variable(eyeDataVariable_Application, 1).Value = "BossThread"
		If m_bCallout Then
			objData.Variable(eyeDataVariable_Callout, 6).Value = ICAOCommon.DisplayMode.eyeDM_Call_UserString
			objData.Variable(eyeDataVariable_String, 6).Value = m_strCallout
		Else
			' The string slot is cleared so no old custom callout text is left behind.
			objData.Variable(eyeDataVariable_Callout, 6).Value = ICAOCommon.DisplayMode.eyeDM_Call_None
			objData.Variable(eyeDataVariable_String, 6).Value = ""
		End If
		' CInt(True) is -1 in VB, so flags are stored as -1/0, and imperial reads as a value below
		' zero.
		objData.Variable(eyeDataVariable_Long, 2).Value = CInt(m_bIsImperial)
		objData.Variable(eyeDataVariable_Long, 3).Value = m_iUnitLenght
		objData.Variable(eyeDataVariable_String, 7).Value = m_strThreadLabel
		objData.Variable(eyeDataVariable_Double, 10).Value = m_dblD
		' The thread type and the metric flag are stored in Double slots, not Long ones.
		objData.Variable(eyeDataVariable_Double, 11).Value = m_iThreadType
		objData.Variable(eyeDataVariable_String, 11).Value = m_strThreadDiam
		objData.Variable(eyeDataVariable_Double, 12).Value = m_dblP
		objData.Variable(eyeDataVariable_Double, 13).Value = m_intSm
		objData.Variable(eyeDataVariable_Long, 15).Value = CInt(m_bPInCallout)
		objData.Variable(eyeDataVariable_Long, 16).Value = CInt(m_bHInCallout)
		objData.Variable(eyeDataVariable_Long, 17).Value = CInt(m_bUserPitch)
		objData.Variable(eyeDataVariable_Long, 18).Value = m_iThreadMode

		If Not m_objRunOutIShape Is Nothing Then
			' The run-out shape is linked by its systemid, and 0 means there is no run-out shape.
			objData.Variable(eyeDataVariable_Double, 20).Value = CDbl(m_objRunOutIShape.systemid)
		Else
			objData.Variable(eyeDataVariable_Double, 20).Value = 0
		End If
		objData.Variable(eyeDataVariable_Long, 21).Value = iBossThreadType			'iBossThreadType

		objData.Variable(eyeDataVariable_Double, 22).Value = dblDiamCyl			'dblDiamCyl
		objData.Variable(eyeDataVariable_Double, 23).Value = dblLenCyl				'dblLenCyl 
		objData.Variable(eyeDataVariable_Double, 24).Value = dblDiamRout			'dblDiamROut 
		objData.Variable(eyeDataVariable_Double, 25).Value = dblLenROut				'dblLenRout
		objData.Variable(eyeDataVariable_Double, 26).Value = m_dblL					'the L

	End Sub

		
End Class
