''' <summary>
''' The base of the shapes whose threads the 2D drawing projects (bolts, screws, threaded bosses,
''' holes, grooves). The drawing asks a shape through these members for the diameters, length,
''' direction and taper of its thread and for its hole data; each shape overrides what it has.
''' A shape that overrides nothing gives no thread (every call returns False).
''' </summary>
Public MustInherit Class IC2DProjectedThreads

    ''' <summary>The text shown with the projected thread.</summary>
    Public Overridable ReadOnly Property IC2DProjectedThreads_Callout() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>What the projection carries over (eDwgTransferFlags).</summary>
    Public Overridable ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>Which of the hole values GetHoleInformation gives.</summary>
    Public Overridable ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>Reads the shape's data; the other calls answer for that shape.</summary>
    Public Overridable Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean
        Return False
    End Function

    ''' <summary>All of the thread's data in one call.</summary>
    Public Overridable Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean
        Return False
    End Function

    Public Overridable Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean
        Return False
    End Function

End Class

''' <summary>The bits of IC2DProjectedThreads_ProjectionFlags.</summary>
<Flags()>
Public Enum eDwgTransferFlags
    TransferThreadLabels = 2
    TransferProjectThreads = 4
    TransferTaperInformation = 8
End Enum

''' <summary>A projection flag: a callout without a thread length.</summary>
Public Enum enuProjectedThreadFlags
    zeroLengthCallout = 16
End Enum

''' <summary>How a thread's callout is shown.</summary>
Public Enum DisplayMode
    eyeDM_Call_None = 0
    eyeDM_Call_UserString = 1
End Enum

''' <summary>The catalogue families (the index of the family's folder and INI file).</summary>
Public Enum CAComponentType
    catCOMP_Screws = 1
End Enum

''' <summary>The CAD systems the catalogue serves.</summary>
Public Enum ICAOSoftware
    CAD_IRONCAD = 1
End Enum
