Namespace interop.ICApiIronCAD
	Public Interface IZFace
		''' <summary>The area to the requested accuracy; the accuracy reached comes back too.</summary>
		Sub GetArea(ByVal dAccuracy As Double, ByRef pdAchieved As Double, ByRef pdArea As Double)
	End Interface

	Public Interface ZFace
		Inherits IZFace
	End Interface

	''' <summary>A curve of a wire's edges (IZWire.GetBody.GetEdges), parameterised from start to end.</summary>
	Public Interface IZEdgeCurve
		Sub GetParameterRange(ByRef pdStart As Double, ByRef pdEnd As Double)
		Sub GetLength(ByVal dStart As Double, ByVal dEnd As Double, ByRef pdLength As Double)
		Sub Evaluate(ByVal dParam As Double, ByRef ppiPoint As ZMathPoint, ByRef ppiFirstDerivative As ZMathVector, ByRef ppiSecondDerivative As ZMathVector)
	End Interface

End Namespace
