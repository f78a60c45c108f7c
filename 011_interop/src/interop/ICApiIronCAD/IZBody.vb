Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	<ComImportAttribute(), _
	GuidAttribute("A22D1C80-96B5-45FD-9748-11B9DF96206D"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBody

		''' <summary>
		''' Ids come back in a VARIANT that has to be unpacked before use. GetEdgeIds does the same.
		''' </summary>
		<DispId(2)> _
		Function GetFaceIds() As <MarshalAsAttribute(UnmanagedType.Struct)> Object

		<DispId(3)> _
		Function GetEdgeIds() As <MarshalAsAttribute(UnmanagedType.Struct)> Object

		''' <summary>The wire's edge curves (IZEdgeCurve).</summary>
		Function GetEdges() As IZArray

		''' <summary>Min x, y, z then max x, y, z, in an array of six doubles.</summary>
		Function GetBoundingBox() As Object

		''' <summary>
		''' The nearest point of the body to piPoint: its distance, the point, the kind and id of
		''' the entity it lies on and the normal there.
		''' </summary>
		Sub FindClosestToPoint(ByVal piPoint As IZMathPoint, ByRef pdDistance As Double, ByRef ppiClosest As ZMathPoint, ByRef peEntityType As eZEntityType, ByRef plEntityId As Integer, ByRef ppiNormal As ZMathVector)

	End Interface

End Namespace
