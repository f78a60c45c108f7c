''' <summary>The box of a scene in page units: BoundPoint1 the lower and BoundPoint2 the upper corner.</summary>
Public Class GARSAVIKElementBoundingBox
    Public Property BoundPoint1 As New ICAOCommon.ICVector4d
    Public Property BoundPoint2 As New ICAOCommon.ICVector4d
End Class
