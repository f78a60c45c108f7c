''' <summary>
''' A spin shape added by Utils.AddSpinShape: the assembly that holds it (cPart), the spin
''' (cSpin) and the polyline of its profile (objPath) the bearing builders fill.
''' </summary>
Public Structure tSpinShapeData
    Public cPart As ICAOCommon.ICShape
    Public cSpin As ICAOCommon.ICShape
    Public objPath As Object
End Structure
