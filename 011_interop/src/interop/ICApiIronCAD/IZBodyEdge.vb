' Declares two COM interfaces that query a body's geometry by numeric id. The edge interface
' covers adjacent faces, start, middle and end points with directions, curve type and circle data.
' The face interface covers mid point and direction, the face object, edge loops, bounding box,
' surface type, and cylinder, sphere and finish data. Results come back through out parameters or
' return values, marshaled as interfaces or variants.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	<ComImportAttribute(), _
	GuidAttribute("A84E04C5-CEF1-4C35-B8BA-FDB80835E6C6"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBodyEdge

		''' <summary>
		''' The adjacent face ids arrive as a VARIANT, marshaled as Struct, which the caller must
		''' cast before use.
		''' </summary>
		<DispId(2)> _
		Sub GetEdgeFaceIds(ByVal lEdgeId As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Struct)> ByRef pvarFaceIds As Object)

		<DispId(6)> _
		Sub GetEdgeMidInfo(ByVal lEdgeId As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiMidPt As ZMathPoint, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiMidDir As ZMathVector)

		<DispId(7)> _
		Sub GetEdgeStartInfo(ByVal lEdgeId As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiStartPt As ZMathPoint, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiStartDir As ZMathVector)

		<DispId(8)> _
		Sub GetEdgeEndInfo(ByVal lEdgeId As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiEndPt As ZMathPoint, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiEndDir As ZMathVector)

		''' <summary>
		''' Default property, so edges(id) gives that edge's curve type.
		''' </summary>
		<DispId(9)> _
		Default ReadOnly Property CurveType(ByVal lEdgeId As Integer) As eZCurve3DType

		Function EdgeType(ByVal lEdgeId As Integer) As eZCurve3DType

		''' <summary>
		''' Center, axis and radius come back only through the ByRef parameters, so callers must
		''' pass variables to receive them.
		''' </summary>
		Sub GetCircleData(ByVal lEdgeId As Integer, ByRef pvbReversed As Boolean, ByRef ppiCenter As ZMathPoint, ByRef ppiAxis As ZMathVector, ByRef pdRadius As Double)

	End Interface

	<ComImportAttribute(), _
	GuidAttribute("690AB7C3-C247-4391-BCF9-C04E3B2DCF4B"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBodyFace

		<DispId(10)> _
		Sub GetFaceMidInfo(ByVal lFaceId As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiMidPt As ZMathPoint, <OutAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByRef ppiMidDir As ZMathVector)


		<DispId(23)> _
		Function GetFace(ByVal lFaceId As Integer) As <MarshalAsAttribute(UnmanagedType.Interface)> ZFace

		''' <summary>The edge ids of a face, outer and inner loops, in an array.</summary>
		Function GetFaceEdgeIds(ByVal lFaceId As Integer) As Object

		Function GetInnerEdgeIds(ByVal lFaceId As Integer) As Object

		''' <summary>Min x, y, z then max x, y, z, in an array of six doubles.</summary>
		Function GetFaceBoundingBox(ByVal lFaceId As Integer) As Object

		''' <summary>Default property, so faces(id) gives the surface type of that face.</summary>
		Default ReadOnly Property SurfaceType(ByVal lFaceId As Integer) As eZSurfaceType

		Sub GetCylinderData(ByVal lFaceId As Integer, ByRef pvbReversed As Boolean, ByRef ppiCenter As ZMathPoint, ByRef ppiAxis As ZMathVector, ByRef pdRadius As Double)

		Sub GetSphereData(ByVal lFaceId As Integer, ByRef pvbReversed As Boolean, ByRef ppiCenter As ZMathPoint, ByRef pdRadius As Double)

		Function GetSurfaceFinish(ByVal lFaceId As Integer, ByVal vbCreate As Boolean) As IZSurfaceFinish

	End Interface

End Namespace
