' Shared helpers that read settings from the add-on's registry keys: UI language, product variant,
' and the library, preferences and application folders. They also resolve a scene element from a
' shape object, compute distances and angles, and convert between a flat 16-value transform array
' and 4×4 matrix objects. The matrix helpers copy twelve values unchanged and pass only entries 12
' to 14, the translation, through unit conversion: system length units to page units on the way
' in, and the reverse on the way out. setActiveLanguage, IsICVellavik and GetLibraryFolder swallow
' errors, while GetPrefsFolder and GetAppFolder catch nothing.
Imports System.Threading
Imports System.Globalization

Imports interop.ICApiIronCAD
Imports IronCADCOMInterop
Imports ICAOCommon

Namespace IPROTabsAndSlots
Module Utils

#Region "GUI"
	''' <summary>
	''' A missing key or value leaves the culture unchanged, because Nothing compares equal to an
	''' empty string; an unknown culture name throws and is swallowed. Only resource lookups made
	''' later on this thread see the new culture.
	''' </summary>
	Public Sub setActiveLanguage()

		Dim sLang As String = ""
		Try
			Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
			If cRegKey IsNot Nothing Then
				sLang = cRegKey.GetValue("Language")
			End If
			If sLang <> "" Then Thread.CurrentThread.CurrentUICulture = New CultureInfo(sLang)
		Catch ex As Exception
			'do nothing
		End Try

	End Sub
#End Region

	''' <summary>
	''' True only when the NameVersion value under the local-machine key ends in "PL". A missing
	''' value makes EndsWith throw on Nothing, which is caught and gives False.
	''' </summary>
	Public Function IsICVellavik() As Boolean
		Dim bRtrn = False

		Try
			Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
			If cRegKey IsNot Nothing Then
				Dim sNameVersion As String = cRegKey.GetValue("NameVersion")
				If sNameVersion.EndsWith("PL") Then
					bRtrn = True
					Return bRtrn
				End If
			End If
		Catch ex As Exception
			'do nothing
		End Try

		Return bRtrn

	End Function

	''' <summary>
	''' Returns the MelneToDir value as stored. A missing key or a read exception gives an empty
	''' string, while a missing value gives Nothing; callers append subfolder names directly to the
	''' result.
	''' </summary>
	Public Function GetLibraryFolder() As String
		Dim sPath As String = ""
		Try
			Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
			If cRegKey IsNot Nothing Then
				sPath = cRegKey.GetValue("MelneToDir")
			End If

		Catch ex As System.Exception
			Return ""
		End Try

		Return sPath

	End Function

	''' <summary>
	''' A literal %APPDATA% token is replaced by the roaming application data folder, so
	''' %APPDATA%\Prefs becomes that folder followed by \Prefs. An empty or missing value falls back
	''' to the fixed default.
	''' </summary>
	Public Function GetPrefsFolder() As String
		Dim sPath As String = ""

		Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
		If cRegKey IsNot Nothing Then
			sPath = cRegKey.GetValue("PrefsDir") 'THIS MIGHT HAVE %APPDATA%

			'CHECK IF HAS %APPDATA%
			If sPath IsNot Nothing AndAlso sPath.Contains("%APPDATA%") Then
				Dim sSpecialPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
				sPath = sPath.Replace("%APPDATA%", sSpecialPath)
			End If
		End If

		If sPath = "" Then
			sPath = "C:\IronPROXT\Prefs"
		End If

		Return sPath

	End Function

	''' <summary>
	''' Opens the key one level at a time, so a missing level leaves sPath as Nothing, which equals
	''' an empty string in VB and also gets the default. Unlike GetPrefsFolder, this default ends in
	''' a backslash.
	''' </summary>
	Public Function GetAppFolder() As String

		Dim cRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
		Dim sPath As String = Nothing

		If cRegKey IsNot Nothing Then
			cRegKey = cRegKey.OpenSubKey("Prirevo")
			If cRegKey IsNot Nothing Then
				cRegKey = cRegKey.OpenSubKey("IronPROXT")
				If cRegKey IsNot Nothing Then
					sPath = cRegKey.GetValue("ApplDir")
				End If
			End If
		End If

		If sPath = "" Then
			sPath = "C:\IronPROXT\"
		End If

		Return sPath

	End Function

	''' <summary>
	''' Reads the shape's tsid property through late binding and resolves it with the document's
	''' scene utility interface; any failure, such as a missing tsid or a document lacking these
	''' interfaces, returns Nothing.
	''' </summary>
	Public Function XFormTShapeToIZElement(ByVal cIZDoc As IZDoc, ByVal objTShape As Object) As IZElement

		Dim cIZElement As interop.ICApiIronCAD.IZElement = Nothing

		Try
			Dim cIZSD As IZSceneDoc = cIZDoc
			Dim lShapeID As Int64 = objTShape.tsid
			Dim cIZSDU As interop.ICApiIronCAD.IZSceneDocUtility = cIZSD
			cIZElement = cIZSDU.GetElementById(lShapeID)

		Catch ex As Exception

		End Try

		Return cIZElement

	End Function

	''' <summary>
	''' Euclidean distance in 3D; for example (0,0,0) to (3,4,0) gives 5.
	''' </summary>
	Public Function GetPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double

		Dim dblDiffX As Double = dblX1 - dblX2
		Dim dblDiffY As Double = dblY1 - dblY2
		Dim dblDiffZ As Double = dblZ1 - dblZ2

		Dim dblDist As Double = Math.Sqrt(Math.Pow(dblDiffX, 2) + Math.Pow(dblDiffY, 2) + Math.Pow(dblDiffZ, 2))

		Return dblDist

	End Function

	''' <summary>
	''' Fills the 4×4 array row by row, with index = row*4 + column, so the translation lies in the
	''' bottom row at entries 12 to 14. Only those three are converted, through a UnitUtils bound to
	''' objPage. mtx must hold at least 16 values.
	''' </summary>
	Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d

		Dim cICMatrix4d As New ICMatrix4d
		Dim MatrixIn(,) As Double = New Double(3, 3) {}
		Dim cUnitUtils As New UnitUtils
		cUnitUtils.Page = objPage

		MatrixIn(0, 0) = mtx(0)
		MatrixIn(0, 1) = mtx(1)
		MatrixIn(0, 2) = mtx(2)
		MatrixIn(0, 3) = mtx(3)
		MatrixIn(1, 0) = mtx(4)
		MatrixIn(1, 1) = mtx(5)
		MatrixIn(1, 2) = mtx(6)
		MatrixIn(1, 3) = mtx(7)
		MatrixIn(2, 0) = mtx(8)
		MatrixIn(2, 1) = mtx(9)
		MatrixIn(2, 2) = mtx(10)
		MatrixIn(2, 3) = mtx(11)
		MatrixIn(3, 0) = cUnitUtils.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 1) = cUnitUtils.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 2) = cUnitUtils.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 3) = mtx(15)

		cICMatrix4d.SetMatrix(MatrixIn)

		Return cICMatrix4d

	End Function

	''' <summary>
	''' Same layout as the overload above, but the unit conversion is taken from the given element.
	''' </summary>
	Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal cIZElement As interop.ICApiIronCAD.IZElement) As ICMatrix4d

		Dim cICMatrix4d As New ICMatrix4d
		Dim MatrixIn(,) As Double = New Double(3, 3) {}
		Dim cIPROUnits As New IPROUnits(cIZElement)

		MatrixIn(0, 0) = mtx(0)
		MatrixIn(0, 1) = mtx(1)
		MatrixIn(0, 2) = mtx(2)
		MatrixIn(0, 3) = mtx(3)
		MatrixIn(1, 0) = mtx(4)
		MatrixIn(1, 1) = mtx(5)
		MatrixIn(1, 2) = mtx(6)
		MatrixIn(1, 3) = mtx(7)
		MatrixIn(2, 0) = mtx(8)
		MatrixIn(2, 1) = mtx(9)
		MatrixIn(2, 2) = mtx(10)
		MatrixIn(2, 3) = mtx(11)
		MatrixIn(3, 0) = cIPROUnits.ConvertUnits(Nothing, mtx(12), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 1) = cIPROUnits.ConvertUnits(Nothing, mtx(13), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 2) = cIPROUnits.ConvertUnits(Nothing, mtx(14), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
		MatrixIn(3, 3) = mtx(15)

		cICMatrix4d.SetMatrix(MatrixIn)

		Return cICMatrix4d

	End Function

	''' <summary>
	''' Reverses GetMatrix4dFromArray: it flattens the matrix row by row and converts the
	''' translation back from page units to system length units. The result is built through the
	''' element's Application, cast to the math utility interface.
	''' </summary>
	Public Function GetIZMatrixFromICMatrix(ByVal cICMtrx As ICMatrix4d, ByVal cIZElement As interop.ICApiIronCAD.IZElement) As ZMathMatrix

		Dim mtxOut(15) As Double
		Dim cIPROUnits As New IPROUnits(cIZElement)

		mtxOut(0) = cICMtrx.Value(0, 0)
		mtxOut(1) = cICMtrx.Value(0, 1)
		mtxOut(2) = cICMtrx.Value(0, 2)
		mtxOut(3) = cICMtrx.Value(0, 3)
		mtxOut(4) = cICMtrx.Value(1, 0)
		mtxOut(5) = cICMtrx.Value(1, 1)
		mtxOut(6) = cICMtrx.Value(1, 2)
		mtxOut(7) = cICMtrx.Value(1, 3)
		mtxOut(8) = cICMtrx.Value(2, 0)
		mtxOut(9) = cICMtrx.Value(2, 1)
		mtxOut(10) = cICMtrx.Value(2, 2)
		mtxOut(11) = cICMtrx.Value(2, 3)
		mtxOut(12) = cIPROUnits.ConvertUnits(Nothing, cICMtrx.Value(3, 0), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
		mtxOut(13) = cIPROUnits.ConvertUnits(Nothing, cICMtrx.Value(3, 1), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
		mtxOut(14) = cIPROUnits.ConvertUnits(Nothing, cICMtrx.Value(3, 2), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
		mtxOut(15) = cICMtrx.Value(3, 3)

		Dim pIZMathUtility As IZMathUtility = cIZElement.Application
		Dim cIZMathMatrix As ZMathMatrix = pIZMathUtility.CreateMathMatrix(mtxOut)
		Return cIZMathMatrix

	End Function

#Region "MATH FUNCTIONS"
	''' <summary>
	''' Gives the angle in radians, with X as the horizontal offset and Y as the vertical one. A
	''' zero Y is nudged to a tiny value so the division cannot fail, and the result is narrowed to
	''' Single.
	''' </summary>
	Private Function Atn2(ByVal X As Double, ByVal Y As Double) As Single

		If (Y = 0) Then
			Y = 0.0000000000001
		End If

		Atn2 = (Math.Atan(Math.Abs(X) / Math.Abs(Y)) * Math.Sign(X) - Math.PI / 2) * Math.Sign(-Y)

	End Function

	''' <summary>
	''' Degrees from point 1 to point 2, counterclockwise from +X. For example, (0,0) to (1,1) gives
	''' about 45, to (-1,0) about 180, and to (0,-1) about -90; identical points give about 90.
	''' Precision is limited by Atn2 returning Single.
	''' </summary>
	Public Function CalcAngleBetweenTwoPoints(ByVal dx1 As Double, ByVal dy1 As Double, ByVal dx2 As Double, ByVal dy2 As Double) As Double

		Dim dangle As Double
		dangle = Atn2((dx2 - dx1), (dy2 - dy1))
		dangle = dangle * 180 / Math.PI

		Return dangle

	End Function

#End Region

End Module
End Namespace
