Imports System.Runtime.InteropServices

Namespace IronCADCOMInterop
	''' <summary>
	''' TypeIdentifier makes this enum equivalent to the one in the IronCAD library, so the values
	''' must match it.
	''' </summary>
	<TypeIdentifier("3de03008-922d-11cf-ac2e-00a024581e5c", "IronCADCOMInterop.EyeHitElementTypes")> _
	Public Enum EyeHitElementTypes As Integer
		triElementHitTypeNone = 0
		triElementHitTypeVertex = 1
		triElementHitTypeEdge = 2
		triElementHitTypeFace = 3
	End Enum

	<TypeIdentifier("3de03008-922d-11cf-ac2e-00a024581e5c", "IronCADCOMInterop.EyeSelectedItemsTypes")> _
	Public Enum EyeSelectedItemsTypes As Integer
		''' <summary>
		''' The values are distinct bits, 1 through 32.
		''' </summary>
		triShape = 1
		triFace = 2
		triSolidFaces = 4
		triSolidEdges = 8
		triSolidVertices = 16
		triTreeShape = 32
	End Enum

End Namespace
