Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports IronCADCOMInterop

''' <summary>
''' The rings' own part of Utils (linked also by 026; the rest is 017's Utils.vb, linked): the ring
''' test, the unit conversion, the matrix print, and the material folder and matrix reading of the
''' gears' Utils (022, the translation kept in model units as the shapes take it). Shapes are
''' late-bound objects, and the first component of each type is used.
''' </summary>
Partial Module Utils
    Private Function IsPartShape(ByVal objShape As Object) As Boolean
        ' A ring holds "IronPRO"/PartKey in the string slots 0-1 of its first user-defined
        ' component, with 0 in property slot 0 (as Seeger.SetData writes them).
        If objShape.Components(EyeShapeComponentTypes.eUserDefinedComponent).Count = 0 Then Return False
        Dim objVar As Object = objShape.Components(EyeShapeComponentTypes.eUserDefinedComponent).Item(1)
        Return objVar.Variable(EyeVariableComponentVariables.eCustomStringVariable, 0).Value = "IronPRO" And _
            objVar.Variable(EyeVariableComponentVariables.eCustomStringVariable, 1).Value = PartKey And _
            objVar.Variable(EyeVariableComponentVariables.eComponentPropertyVariable, 0).Value = 0
    End Function

    Public Function ConvertUnit(ByVal objPage As Object, ByVal value As Double, ByVal iFromUnit As ICAOCommon.UnitUtils.ICUnit, ByVal iToUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Return New ICAOCommon.UnitUtils().ConvertUnits(objPage, value, iFromUnit, iToUnit)
    End Function

    Public Sub printMatrix(ByVal cMtrx As ICAOCommon.ICMatrix4d, Optional ByVal strName As String = "")
        Debug.Print("**** Matrix of " & strName & " ***")
        Debug.Print(cMtrx.Value(0, 0) & "   " & cMtrx.Value(0, 1) & "   " & cMtrx.Value(0, 2) & "   " & cMtrx.Value(0, 3))
        Debug.Print(cMtrx.Value(1, 0) & "   " & cMtrx.Value(1, 1) & "   " & cMtrx.Value(1, 2) & "   " & cMtrx.Value(1, 3))
        Debug.Print(cMtrx.Value(2, 0) & "   " & cMtrx.Value(2, 1) & "   " & cMtrx.Value(2, 2) & "   " & cMtrx.Value(2, 3))
        Debug.Print(cMtrx.Value(3, 0) & "   " & cMtrx.Value(3, 1) & "   " & cMtrx.Value(3, 2) & "   " & cMtrx.Value(3, 3))
        Debug.Print("")
        Debug.Print("")
    End Sub

    ''' <summary>
    ''' mtx must hold at least 16 values in row order. Only the translation row (indices 12 to 14)
    ''' is converted from system to scene units. The rotation and scale terms and index 15 are
    ''' copied unchanged.
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim dblData(3, 3) As Double
        Dim cUnitsUtils As UnitUtils = New UnitUtils
        Dim objFinalMtrx As ICMatrix4d = New ICMatrix4d
        cUnitsUtils.Page = objPage

        dblData(0, 0) = mtx(0)
        dblData(0, 1) = mtx(1)
        dblData(0, 2) = mtx(2)
        dblData(0, 3) = mtx(3)

        dblData(1, 0) = mtx(4)
        dblData(1, 1) = mtx(5)
        dblData(1, 2) = mtx(6)
        dblData(1, 3) = mtx(7)

        dblData(2, 0) = mtx(8)
        dblData(2, 1) = mtx(9)
        dblData(2, 2) = mtx(10)
        dblData(2, 3) = mtx(11)

        ' The page is set on the converter above, and Nothing is passed as the page for each call.
        dblData(3, 0) = cUnitsUtils.ConvertUnits(Nothing, mtx(12), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 1) = cUnitsUtils.ConvertUnits(Nothing, mtx(13), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 2) = cUnitsUtils.ConvertUnits(Nothing, mtx(14), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 3) = mtx(15)

        objFinalMtrx.SetMatrix(dblData)

        Return objFinalMtrx
    End Function
End Module
