Namespace interop.ICApiIronCAD
	''' <summary>
	''' A 4x4 transform. Data holds its 16 values row by row; points are rows multiplied from the
	''' left, so elements 12 to 14 are the translation (the callers write the position there).
	''' </summary>
	Public Interface IZMathMatrix
		''' <summary>
		''' Typed Object, but MultiplyBy and TransformBy cast it straight to Double(), so any
		''' implementation they receive must return a Double array of at least 16 values.
		''' </summary>
		Property Data() As Object
		Sub GetTranslation(ByRef pdX As Double, ByRef pdY As Double, ByRef pdZ As Double)
		Sub SetTranslation(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
		Sub Invert()
		ReadOnly Property Mirrored() As Boolean
		''' <summary>Replaces this transform with this one followed by piMatrix.</summary>
		Sub MultiplyBy(ByVal piMatrix As IZMathMatrix)
		''' <summary>The rotation part as an angle in radians about a unit axis.</summary>
		Sub GetRotationAngleAxis(ByRef pdAngle As Double, ByRef ppiAxis As ZMathVector)
	End Interface

	Public Interface IZMathPoint
		Property X() As Double
		Property Y() As Double
		Property Z() As Double
	End Interface

	Public Interface IZMathVector
		Property X() As Double
		Property Y() As Double
		Property Z() As Double
		ReadOnly Property Length() As Double
		Function Dot(ByVal piVector As IZMathVector) As Double
	End Interface

	''' <summary>
	''' The math objects are plain values, so the add-ins may create them themselves (New
	''' ZMathMatrix gives the identity).
	''' </summary>
	Public Class ZMathMatrix
		Implements IZMathMatrix

		''' <summary>
		''' Row-major identity: ones at 0, 5, 10 and 15, and a zero translation in 12 to 14.
		''' </summary>
		Private m_dData() As Double = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}

		Public Sub New()
		End Sub

		Public Sub New(ByVal dData() As Double)
			' Going through the Data setter pads a short array with zeros: 12 values leave
			' elements 12 to 15 at 0, so even m(15) becomes 0.
			Me.Data = dData
		End Sub

		''' <summary>Reads give a copy; a write takes the first 16 numbers of any array.</summary>
		Public Property Data() As Object Implements IZMathMatrix.Data
			Get
				' Clone returns a new Double array typed as Object, so callers may edit it freely
				' and the casts to Double() elsewhere succeed.
				Return m_dData.Clone()
			End Get
			Set(ByVal value As Object)
				' The new array is built separately and swapped in only at the end, so a value
				' CDbl cannot convert throws and leaves the old 16 numbers in place; Nothing fails
				' in the For Each.
				Dim dNew(15) As Double
				Dim i As Integer = 0
				For Each v As Object In CType(value, IEnumerable)
					If i > 15 Then Exit For
					dNew(i) = CDbl(v)
					i += 1
				Next
				m_dData = dNew
			End Set
		End Property

		Public Sub GetTranslation(ByRef pdX As Double, ByRef pdY As Double, ByRef pdZ As Double) Implements IZMathMatrix.GetTranslation
			pdX = m_dData(12) : pdY = m_dData(13) : pdZ = m_dData(14)
		End Sub

		Public Sub SetTranslation(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) Implements IZMathMatrix.SetTranslation
			m_dData(12) = dX : m_dData(13) = dY : m_dData(14) = dZ
		End Sub

		Public ReadOnly Property Mirrored() As Boolean Implements IZMathMatrix.Mirrored
			Get
				Dim m = m_dData
				' Determinant of the upper-left 3x3 by cofactors along the first row; a reflection
				' such as diagonal -1, 1, 1 gives -1 and True, while a flattening (0) gives False.
				Dim dDet As Double = m(0) * (m(5) * m(10) - m(6) * m(9)) - m(1) * (m(4) * m(10) - m(6) * m(8)) + m(2) * (m(4) * m(9) - m(5) * m(8))
				Return dDet < 0
			End Get
		End Property

		Public Sub MultiplyBy(ByVal piMatrix As IZMathMatrix) Implements IZMathMatrix.MultiplyBy
			Dim b As Double() = CType(piMatrix.Data, Double())
			Dim r(15) As Double
			For i As Integer = 0 To 3
				For j As Integer = 0 To 3
					Dim s As Double = 0
					For k As Integer = 0 To 3
						' r = this × b with row vectors, so a point moves by this transform first
						' and by piMatrix second: a translation by (1,0,0) multiplied by a scale
						' of 2 sends the origin to (2,0,0). Since b is a copy and r is separate,
						' MultiplyBy(Me) also squares correctly.
						s += m_dData(i * 4 + k) * b(k * 4 + j)
					Next
					r(i * 4 + j) = s
				Next
			Next
			m_dData = r
		End Sub

		''' <summary>Gauss-Jordan with pivoting; a singular matrix is left as it is.</summary>
		Public Sub Invert() Implements IZMathMatrix.Invert
			' An augmented block [M | I], four rows by eight columns; reducing the left half to
			' the identity turns the right half into the inverse.
			Dim a(3, 7) As Double
			For i As Integer = 0 To 3
				For j As Integer = 0 To 3
					a(i, j) = m_dData(i * 4 + j)
				Next
				a(i, 4 + i) = 1
			Next
			For c As Integer = 0 To 3
				Dim p As Integer = c
				For r As Integer = c + 1 To 3
					' Partial pivoting: the row from c down with the largest magnitude in column c
					' becomes the pivot, which keeps zero or tiny pivots off the diagonal.
					If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
				Next
				' m_dData is written only at the end, so this early return leaves the matrix
				' unchanged; the threshold is tiny, so a nearly singular matrix is still inverted.
				If Math.Abs(a(p, c)) < 1.0E-300 Then Return
				If p <> c Then
					For j As Integer = 0 To 7
						Dim t As Double = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
					Next
				End If
				Dim d As Double = a(c, c)
				For j As Integer = 0 To 7
					a(c, j) /= d
				Next
				For r As Integer = 0 To 3
					' Clears column c in every other row, above as well as below, so no back
					' substitution is needed; inverting a translation by (1,2,3) gives (-1,-2,-3)
					' in 12 to 14.
					If r <> c AndAlso a(r, c) <> 0 Then
						Dim f As Double = a(r, c)
						For j As Integer = 0 To 7
							a(r, j) -= f * a(c, j)
						Next
					End If
				Next
			Next
			For i As Integer = 0 To 3
				For j As Integer = 0 To 3
					m_dData(i * 4 + j) = a(i, 4 + j)
				Next
			Next
		End Sub

		Public Sub GetRotationAngleAxis(ByRef pdAngle As Double, ByRef ppiAxis As ZMathVector) Implements IZMathMatrix.GetRotationAngleAxis
			Dim m = m_dData
			' For a rotation the trace of the 3x3 is 1 + 2cos θ, and the clamp stops rounding from
			' pushing Acos out of [-1, 1]; for 90° about Z, (0 + 0 + 1 - 1) / 2 = 0, giving π/2.
			Dim dCos As Double = Math.Max(-1.0, Math.Min(1.0, (m(0) + m(5) + m(10) - 1) / 2))
			pdAngle = Math.Acos(dCos)
			' In this row-vector layout the antisymmetric part is 2 sin θ times the axis: for that
			' 90° turn m(1) = 1 and m(4) = -1, so z = 2 and the axis is (0, 0, 1).
			Dim x As Double = m(6) - m(9), y As Double = m(8) - m(2), z As Double = m(1) - m(4)
			Dim dLen As Double = Math.Sqrt(x * x + y * y + z * z)
			' When sin θ is near zero the angle is 0 or π and the antisymmetric part carries no
			' axis; for 0 any axis will do, and Z is taken.
			If dLen < 0.000000001 Then
				If dCos > 0 Then
					x = 0 : y = 0 : z = 1
				Else
					' Half a turn: the axis comes from the diagonal, its signs from the rows.
					x = Math.Sqrt(Math.Max(0, (m(0) + 1) / 2))
					y = Math.Sqrt(Math.Max(0, (m(5) + 1) / 2))
					z = Math.Sqrt(Math.Max(0, (m(10) + 1) / 2))
					If x > 0.000001 Then
						If m(1) < 0 Then y = -y
						If m(2) < 0 Then z = -z
					ElseIf m(6) < 0 Then
						z = -z
					End If
				End If
				' A half turn about X (diagonal 1, -1, -1) gives (1, 0, 0) here, already of unit
				' length.
				dLen = Math.Sqrt(x * x + y * y + z * z)
			End If
			' The angle from Acos lies between 0 and π, so the direction of the turn is carried by
			' the sign of the axis.
			ppiAxis = New ZMathVector(x / dLen, y / dLen, z / dLen)
		End Sub
	End Class

	Public Class ZMathPoint
		Implements IZMathPoint

		Public Sub New()
		End Sub

		Public Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
			X = dX : Y = dY : Z = dZ
		End Sub

		Public Property X() As Double Implements IZMathPoint.X
		Public Property Y() As Double Implements IZMathPoint.Y
		Public Property Z() As Double Implements IZMathPoint.Z

		''' <summary>Moves the point by the transform, translation included.</summary>
		Public Sub TransformBy(ByVal piMatrix As IZMathMatrix)
			' Only the first three columns are used: elements 3, 7, 11 and 15 are ignored, so
			' there is no perspective divide.
			Dim m As Double() = CType(piMatrix.Data, Double())
			Dim dX As Double = X * m(0) + Y * m(4) + Z * m(8) + m(12)
			Dim dY As Double = X * m(1) + Y * m(5) + Z * m(9) + m(13)
			Dim dZ As Double = X * m(2) + Y * m(6) + Z * m(10) + m(14)
			X = dX : Y = dY : Z = dZ
		End Sub
	End Class

	Public Class ZMathVector
		Implements IZMathVector

		Public Sub New()
		End Sub

		Public Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
			X = dX : Y = dY : Z = dZ
		End Sub

		Public Property X() As Double Implements IZMathVector.X
		Public Property Y() As Double Implements IZMathVector.Y
		Public Property Z() As Double Implements IZMathVector.Z

		Public ReadOnly Property Length() As Double Implements IZMathVector.Length
			Get
				Return Math.Sqrt(X * X + Y * Y + Z * Z)
			End Get
		End Property

		Public Function Dot(ByVal piVector As IZMathVector) As Double Implements IZMathVector.Dot
			Return X * piVector.X + Y * piVector.Y + Z * piVector.Z
		End Function
	End Class

End Namespace
