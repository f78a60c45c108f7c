Imports System.Runtime.InteropServices

Namespace IronCADCOMInterop
	''' <summary>
	''' The values must match the ones in the IronCAD library.
	''' </summary>
	Public Enum EyeHitElementTypes As Integer
		triElementHitTypeNone = 0
		triElementHitTypeVertex = 1
		triElementHitTypeEdge = 2
		triElementHitTypeFace = 3
		eyeHitVertex = 1
		eHitEdge = 2
		EyeHET_Edge = 2
		eyeHitEdge = 2
		eyeFaceHit = 3
		eyeHitFace = 3
		eyeBodyHit = 4
		iEyeHitElementType_ShapeComponent = 2 ' the hit on an edge of a shape component (a circle for the boss thread)
	End Enum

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
		eSelectedShapes = 1
		eShapesOnly = 1
		eyeSelectAllShape = 1
		eyeSelectedItem_Shape = 1
		eyeSelectedItemsShapes = 1
		eyeSelectedItemsTypesShape = 1
		eyeSelectedPageShapes = 1
		eyeSelectedShapes = 1
		eyeSelectionShape = 1
		eyeSelectionTypeShapes = 1
		eyeShapes = 1
		eyeSelectedParts = 32
		eyeSelectPart = 32
		eyeActiveSelection = 63
		eyeAllSelectedItems = 63
		eyeSelectedItemsPages = 64
		EyeSelectedWires = 128
		eyHighLighted = 256
		eyDocumentShape = 512
		eSelectedItemsFilter_PLM_Objects = 1024
	End Enum

End Namespace
