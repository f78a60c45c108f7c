''' <summary>
''' The views of the sketch: SetView shows reference image number iView (0 top, 1 front, 2 right,
''' the order OpenImageReferenceFiles adds them), and StandardView tells the cameras which plane
''' the sketch shows.
''' </summary>
Public Enum cView As Integer
    cViewZ = 0
    cViewY = 1
    cViewX = 2
End Enum

Partial Public Class SketcherCtrl
    Public Enum StandardViews As Integer
        PLAN_XY = 0
        PLAN_XZ = 1
        PLAN_YZ = 2
    End Enum
End Class
