' Part of the IronCAD stand-in (see Program.vb): the document as the smart API sees it (scene and
' drawing document, selection, camera, configurations, windows, printing and export).
Imports interop.ICApiIronCAD

Partial Public Class HostDoc
    Implements IZSceneDoc, IZSceneDocUtility, IZSceneDocProperty, IZDrawingDoc

    Private m_childCursor As Integer
    Public ReadOnly DocAttributeSets As New List(Of HostAttributeSet)
    Public ReadOnly PrintSettings As New HostPrintControl(Me)
    Public ReadOnly ExportSettings As New HostExportControl(Me)
    Public Property ActiveSheetIndex As Integer

    ' ---- IZDoc ---------------------------------------------------------------------------------

    Private Sub ZClose2(immediately As Boolean) Implements IZDoc.Close2
        App.CloseDoc(Me)
    End Sub

    Private Sub ZClose() Implements IZDoc.Close
        App.CloseDoc(Me)
    End Sub

    Public ReadOnly Property DocType As eZDocType Implements IZDoc.Type
        Get
            Return If(Kind = "drawing", eZDocType.Z_DRAWING, eZDocType.Z_SCENE)
        End Get
    End Property

    ''' <summary>The document takes the new file, as IronCAD's Save As does (a closed one fails).</summary>
    Private Sub ZSaveAs(file As String) Implements IZDoc.SaveAs
        If Not App.Docs.Contains(Me) Then Throw New InvalidOperationException("the document is closed")
        SceneFile.Save(Me, file)
        Path = file
        Modified = False
    End Sub

    Private Sub ZSetModifiedFlag(modified As Boolean) Implements IZDoc.SetModifiedFlag
        Me.Modified = modified
    End Sub

    ' ---- IZSceneDoc ----------------------------------------------------------------------------

    ''' <summary>The full file name once the document has a file (callers save beside it), else its name.</summary>
    Private ReadOnly Property ZName As String Implements IZSceneDoc.Name
        Get
            Return If(Path <> "", Path, Name)
        End Get
    End Property

    Private ReadOnly Property ZAttributeMgr As ZAttributeMgr Implements IZSceneDoc.AttributeMgr
        Get
            Return New HostAttributeMgr(DocAttributeSets, Me)
        End Get
    End Property

    Private ReadOnly Property ZCameraMgr As IZCameraMgr Implements IZSceneDoc.CameraMgr
        Get
            Return Camera
        End Get
    End Property

    Private ReadOnly Property ZConfigurationMgr As IZConfigurationMgr Implements IZSceneDoc.ConfigurationMgr
        Get
            Return New HostConfigMgr(Me)
        End Get
    End Property

    Private ReadOnly Property ZPrintControl As IZPrintControl Implements IZSceneDoc.PrintControl
        Get
            Return PrintSettings
        End Get
    End Property

    Private ReadOnly Property ZWindowMgr As IZWindowMgr Implements IZSceneDoc.WindowMgr
        Get
            Return New HostWindow(Me)
        End Get
    End Property

    Public Function SelectionMgr() As IZSelectionMgr Implements IZSceneDoc.SelectionMgr
        Return New HostSelectionMgr(Me)
    End Function

    Private Function ZGetTopElement() As IZElement Implements IZSceneDoc.GetTopElement
        Return Root
    End Function

    Private Function ZGetFirstChild() As IZElement Implements IZSceneDoc.GetFirstChild
        m_childCursor = 0
        Return ZGetNextChild()
    End Function

    Private Function ZGetNextChild() As IZElement Implements IZSceneDoc.GetNextChild
        If m_childCursor >= Root.Children.Count Then Return Nothing
        m_childCursor += 1
        Return Root.Children(m_childCursor - 1)
    End Function

    Private Function ZGetChildrenElementsCount() As Integer Implements IZSceneDoc.GetChildrenElementsCount
        Return Root.Children.Count
    End Function

    Private Function ZCreateAssembly() As IZAssembly Implements IZSceneDoc.CreateAssembly
        Return Root.AddChild("assembly", "")
    End Function

    Private Function ZImportModel(file As String, linked As Boolean) As IZElement Implements IZSceneDoc.ImportModel
        Return Root.AddFromFile(file, linked)
    End Function

    ''' <summary>The files the scene links to directly (its top elements' external files).</summary>
    Private Function ZGetDirectLinksInfo() As Object Implements IZSceneDoc.GetDirectLinksInfo
        Return Root.Children.Where(Function(e) e.ExternalFile <> "").Select(Function(e) e.ExternalFile).ToArray()
    End Function

    Private Sub ZExportImage2(file As String, format As eZImageFormat, w As Integer, h As Integer, flag As Boolean, Optional idsToHide As Object = Nothing) Implements IZSceneDoc.ExportImage2
        Dim hidden As New HashSet(Of Integer)
        If TypeOf idsToHide Is IEnumerable Then
            For Each i In CType(idsToHide, IEnumerable)
                hidden.Add(CInt(i))
            Next
        End If
        WriteImage(file, "image " & format.ToString() & " " & w & "x" & h, w, h, AllElements().Where(Function(e) e.Shown AndAlso Not hidden.Contains(e.Id)))
    End Sub

    ''' <summary>
    ''' The body is empty, so nothing is repainted here, whereas IronCAD's Redraw repaints the
    ''' scene's views.
    ''' </summary>
    Private Sub ZRedraw() Implements IZSceneDoc.Redraw
    End Sub

    Private Sub ZUpdate() Implements IZSceneDoc.Update
        Update()
    End Sub

    Private Sub ZSave() Implements IZSceneDoc.Save
        If Path = "" Then Throw New InvalidOperationException("the document has no file yet")
        SceneFile.Save(Me, Path)
    End Sub

    ' ---- IZSceneDocUtility ---------------------------------------------------------------------

    Private Function ZGetElementById(id As Integer) As IZElement Implements IZSceneDocUtility.GetElementById
        Return FindById(id)
    End Function

    ''' <summary>The elements whose boxes the ray meets, as ray test results, nearest first.</summary>
    Private Function ZRayTest(ctx As ZRayTestContext) As IZArray Implements IZSceneDocUtility.RayTest
        Dim p() As Double = HostShape.Coords(ctx.RayPoint)
        Dim d() As Double = HostShape.Coords(ctx.RayDirection)
        Dim hits As List(Of Geometry.RayHit) = Geometry.RayTest(Me, p, d, ctx.RayRadius, TryCast(ctx.ChildElementToIgnore, HostShape))
        If ctx.MaxHitNumber > 0 AndAlso hits.Count > ctx.MaxHitNumber Then hits = hits.Take(ctx.MaxHitNumber).ToList()
        Return New HostArray(hits.Select(Function(h) CObj(New HostRayResult(h))))
    End Function

    ''' <summary>Hides the selection; hidden elements leave the selection.</summary>
    Private Sub ZHideSelected() Implements IZSceneDocUtility.HideSelected
        For Each s In Selection
            s.Hidden = True
        Next
        Selection.Clear()
        Modified = True
    End Sub

    Private Sub ZHideUnSelected() Implements IZSceneDocUtility.HideUnSelected
        For Each s In AllElements()
            If Not Selection.Contains(s) AndAlso Not Selection.Any(Function(x) x.Descendants(True).Contains(s) OrElse s.Descendants(True).Contains(x)) Then s.Hidden = True
        Next
        Modified = True
    End Sub

    Private Sub ZShowSelected() Implements IZSceneDocUtility.ShowSelected
        For Each s In Selection
            s.Hidden = False
        Next
        Modified = True
    End Sub

    ''' <summary>Reads again the cells of the parameters tied to a spreadsheet (excel(...)), then updates the scene.</summary>
    Private Sub ZUpdateExcel() Implements IZSceneDocUtility.UpdateExcel
        For Each s In AllElements()
            For Each p In s.Params
                p.ReadExcel()
            Next
        Next
        Update()
    End Sub

    ' ---- IZSceneDocProperty --------------------------------------------------------------------

    Private Shared ReadOnly UnitNames As String() = {"mm", "cm", "m", "in", "ft", "yd"}

    Private Property ZLengthUnit As eZLengthUnit Implements IZSceneDocProperty.LengthUnit
        Get
            Dim i As Integer = Array.IndexOf(UnitNames, Units)
            Return CType(If(i < 0, 0, i), eZLengthUnit)
        End Get
        Set(value As eZLengthUnit)
            Units = UnitNames(Math.Max(0, Math.Min(UnitNames.Length - 1, CInt(value))))
            Modified = True
        End Set
    End Property

    ' ---- IZDrawingDoc --------------------------------------------------------------------------

    Private ReadOnly Property ZActiveSheet As IZTDSheet Implements IZDrawingDoc.ActiveSheet
        Get
            If Sheets_.Count = 0 Then Return Nothing
            Return Sheets_(Math.Min(ActiveSheetIndex, Sheets_.Count - 1))
        End Get
    End Property

    Private ReadOnly Property ZTDExportControl As IZTDExportControl Implements IZDrawingDoc.TDExportControl
        Get
            Return ExportSettings
        End Get
    End Property

    Private Function ZGetTDSheets() As Object Implements IZDrawingDoc.GetTDSheets
        Return Sheets_.Cast(Of Object)().ToArray()
    End Function

    Private Function ZGetTDSheetsCount() As Integer Implements IZDrawingDoc.GetTDSheetsCount
        Return Sheets_.Count
    End Function

    Private Function ZGetTDSheetsZArray() As IZArray Implements IZDrawingDoc.GetTDSheetsZArray
        Return New HostArray(Sheets_.Cast(Of Object)())
    End Function

    Private Function ZGetLinkedScenes() As Object Implements IZDrawingDoc.GetLinkedScenes
        Return Enumerable.Range(0, LinkedScenes.Count).Select(Function(i) CObj(New HostLinkedScene(Me, i))).ToArray()
    End Function

    Private Function ZGetLinkedScenesCount() As Integer Implements IZDrawingDoc.GetLinkedScenesCount
        Return LinkedScenes.Count
    End Function

    ''' <summary>
    ''' Here each view of every sheet only has its update counter raised by one, while IronCAD's
    ''' UpdateAll regenerates the drawing's views from their scenes.
    ''' </summary>
    Private Sub ZUpdateAll() Implements IZDrawingDoc.UpdateAll
        For Each s In Sheets_
            For Each v In s.Views
                v.UpdateCount += 1
            Next
        Next
    End Sub

End Class

Public Class HostRayResult
    Implements IZRayTestEntityResult

    Private ReadOnly m_h As Geometry.RayHit

    Public Sub New(h As Geometry.RayHit)
        m_h = h
    End Sub

    Public ReadOnly Property HitElement As IZElement Implements IZRayTestResult.HitElement
        Get
            Return m_h.Element
        End Get
    End Property

    ''' <summary>In the hit element's own coordinates (the callers carry it to global through the element's transform).</summary>
    Public ReadOnly Property HitPoint As ZMathPoint Implements IZRayTestResult.HitPoint
        Get
            Dim p() As Double = MathUtil.TransformPoint(MathUtil.Invert(m_h.Element.GlobalMatrix), m_h.Point)
            Return New ZMathPoint(p(0), p(1), p(2))
        End Get
    End Property

    ''' <summary>In the hit element's own coordinates, as the hit point.</summary>
    Public ReadOnly Property NormalDirection As ZMathVector Implements IZRayTestResult.NormalDirection
        Get
            Dim n() As Double = MathUtil.TransformVector(MathUtil.Invert(m_h.Element.GlobalMatrix), m_h.Normal)
            Return New ZMathVector(n(0), n(1), n(2))
        End Get
    End Property

    Public ReadOnly Property [Type] As eZEntityType Implements IZRayTestResult.Type
        Get
            ' Every hit is reported as a face here, whatever was struck; IronCAD reports the kind
            ' of entity the ray actually met.
            Return eZEntityType.Z_ENTITY_FACE
        End Get
    End Property
End Class

Public Class HostSelectionMgr
    Implements IZSelectionMgr

    Private ReadOnly m_doc As HostDoc

    Public Sub New(doc As HostDoc)
        m_doc = doc
    End Sub

    Public Function SelectionsAvailable() As Boolean Implements IZSelectionMgr.SelectionsAvailable
        Return m_doc.Selection.Count > 0
    End Function

    Public Function GetSelectedElements() As Object Implements IZSelectionMgr.GetSelectedElements
        Return m_doc.Selection.Cast(Of Object)().ToArray()
    End Function

    Public Function GetSelectedElementsZArray() As IZArray Implements IZSelectionMgr.GetSelectedElementsZArray
        Return New HostArray(m_doc.Selection.Cast(Of Object)())
    End Function

    Public Sub AddElementToSelection(e As IZElement, append As Boolean) Implements IZSelectionMgr.AddElementToSelection
        If Not append Then m_doc.Selection.Clear()
        Dim s As HostShape = CType(e, HostShape)
        If Not m_doc.Selection.Contains(s) Then m_doc.Selection.Add(s)
    End Sub

    Public Sub RemoveElementFromSelection(e As IZElement) Implements IZSelectionMgr.RemoveElementFromSelection
        m_doc.Selection.Remove(CType(e, HostShape))
    End Sub

    Public Sub RemoveAllFromSelection() Implements IZSelectionMgr.RemoveAllFromSelection
        m_doc.Selection.Clear()
    End Sub

    Public Sub SelectAllTopLevelElements() Implements IZSelectionMgr.SelectAllTopLevelElements
        m_doc.Selection.Clear()
        m_doc.Selection.AddRange(m_doc.Root.Children)
    End Sub

    Public Sub HideSelectedElements() Implements IZSelectionMgr.HideSelectedElements
        For Each s In m_doc.Selection
            s.Hidden = True
        Next
        m_doc.Selection.Clear()
        m_doc.Modified = True
    End Sub

    Public Sub UnhideAllElements() Implements IZSelectionMgr.UnhideAllElements
        For Each s In m_doc.AllElements()
            s.Hidden = False
        Next
        m_doc.Modified = True
    End Sub

    ''' <summary>An interactive pick runs until stopped; the stand-in has no user picking in between.</summary>
    Public Function CreateInteractor() As IZInteractor Implements IZSelectionMgr.CreateInteractor
        Return New HostInteractor()
    End Function
End Class

Public Class HostInteractor
    Implements IZInteractor

    Public Property Running As Boolean

    Public Sub Start() Implements IZInteractor.Start
        Running = True
    End Sub

    Public Sub [Stop]() Implements IZInteractor.Stop
        Running = False
    End Sub
End Class

Partial Public Class HostCamera
    Implements IZCamera, IZCameraMgr

    Private ReadOnly Property ZActiveCamera As IZCamera Implements IZCameraMgr.ActiveCamera
        Get
            Return Me
        End Get
    End Property

    Private Property ZPosition As Object Implements IZCamera.Position
        Get
            Return Position.Clone()
        End Get
        Set(value As Object)
            Position = HostShape.Coords(value)
        End Set
    End Property

    Private Property ZDirection As Object Implements IZCamera.Direction
        Get
            Return Direction.Clone()
        End Get
        Set(value As Object)
            Direction = HostShape.Coords(value)
        End Set
    End Property

    Private Property ZUp As Object Implements IZCamera.Up
        Get
            Return Up.Clone()
        End Get
        Set(value As Object)
            Up = HostShape.Coords(value)
        End Set
    End Property

    Private Property ZCenterOfInterest As Object Implements IZCamera.CenterOfInterest
        Get
            Return CenterOfInterest.Clone()
        End Get
        Set(value As Object)
            CenterOfInterest = HostShape.Coords(value)
        End Set
    End Property

    Private Property ZFieldOfView As Double Implements IZCamera.FieldOfView
        Get
            Return FieldOfView
        End Get
        Set(value As Double)
            FieldOfView = value
        End Set
    End Property

    Private Property ZScale As Double Implements IZCamera.Scale
        Get
            Return Scale
        End Get
        Set(value As Double)
            Scale = value
        End Set
    End Property

    Private Property ZNear As Double Implements IZCamera.Near
        Get
            Return Near
        End Get
        Set(value As Double)
            Near = value
        End Set
    End Property

    Private Property ZFar As Double Implements IZCamera.Far
        Get
            Return Far
        End Get
        Set(value As Double)
            Far = value
        End Set
    End Property

    Private Property ZPerspective As Boolean Implements IZCamera.Perspective
        Get
            Return Perspective
        End Get
        Set(value As Boolean)
            Perspective = value
        End Set
    End Property

    Private Property ZPanoramicMode As Integer Implements IZCamera.PanoramicMode
        Get
            Return If(PanoramicMode, 1, 0)
        End Get
        Set(value As Integer)
            PanoramicMode = value <> 0
        End Set
    End Property
End Class

Public Class HostConfigMgr
    Implements IZConfigurationMgr

    Private ReadOnly m_doc As HostDoc

    Public Sub New(doc As HostDoc)
        m_doc = doc
        If doc.Configurations.Count = 0 Then doc.Configurations.Add(New HostConfig With {.Id = 1, .Name = "Default", .IsDefault = True, .Active = True})
    End Sub

    Public ReadOnly Property ActiveConfiguration As IZConfiguration Implements IZConfigurationMgr.ActiveConfiguration
        Get
            Return If(m_doc.Configurations.FirstOrDefault(Function(c) c.Active), m_doc.Configurations(0))
        End Get
    End Property

    Public ReadOnly Property DefaultConfiguration As IZConfiguration Implements IZConfigurationMgr.DefaultConfiguration
        Get
            Return If(m_doc.Configurations.FirstOrDefault(Function(c) c.IsDefault), m_doc.Configurations(0))
        End Get
    End Property

    Public Function GetConfigurationByName(name As String) As IZConfiguration Implements IZConfigurationMgr.GetConfigurationByName
        Return m_doc.Configurations.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function CreateConfiguration(name As String, f1 As Boolean, f2 As Boolean, Optional f3 As Boolean = True) As IZConfiguration Implements IZConfigurationMgr.CreateConfiguration
        Dim c As New HostConfig With {.Id = m_doc.Configurations.Max(Function(x) x.Id) + 1, .Name = name, .Doc = m_doc}
        c.SuppressedIds.AddRange(m_doc.AllElements().Where(Function(e) e.Suppressed).Select(Function(e) e.Id))
        m_doc.Configurations.Add(c)
        m_doc.Modified = True
        Return c
    End Function

    Public Sub Remove(id As Integer) Implements IZConfigurationMgr.Remove
        m_doc.Configurations.RemoveAll(Function(c) c.Id = id)
        m_doc.Modified = True
    End Sub
End Class

Partial Public Class HostConfig
    Implements IZConfiguration

    Public Property Doc As HostDoc

    Private ReadOnly Property ZId As Integer Implements IZConfiguration.Id
        Get
            Return Id
        End Get
    End Property

    Private ReadOnly Property ZIsDefault As Boolean Implements IZConfiguration.IsDefault
        Get
            Return IsDefault
        End Get
    End Property

    Public Sub Activate(flag As Boolean) Implements IZConfiguration.Activate
        If Doc IsNot Nothing Then
            For Each c In Doc.Configurations
                c.Active = False
            Next
        End If
        Active = True
    End Sub
End Class

''' <summary>The document's window and its active pane.</summary>
Public Class HostWindow
    Implements IZWindowMgr, IZWindow, IZPane, IZRender

    Private ReadOnly m_doc As HostDoc

    Public Sub New(doc As HostDoc)
        m_doc = doc
    End Sub

    Public ReadOnly Property ActivePane As IZPane Implements IZWindowMgr.ActivePane
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As IZWindow Implements IZWindowMgr.ActiveWindow
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Render As IZRender Implements IZPane.Render
        Get
            Return Me
        End Get
    End Property

    ''' <summary>Points the camera at the centre of everything: the eye moves with the target, the view keeps its direction.</summary>
    Public Sub FitGeometry() Implements IZPane.FitGeometry
        Dim b() As Double = m_doc.Root.BoundingBox()
        If b Is Nothing Then Return
        Dim c() As Double = m_doc.Camera.CenterOfInterest, p() As Double = m_doc.Camera.Position
        m_doc.Camera.CenterOfInterest = {(b(0) + b(3)) / 2, (b(1) + b(4)) / 2, (b(2) + b(5)) / 2}
        m_doc.Camera.Position = {p(0) - c(0) + m_doc.Camera.CenterOfInterest(0), p(1) - c(1) + m_doc.Camera.CenterOfInterest(1), p(2) - c(2) + m_doc.Camera.CenterOfInterest(2)}
    End Sub

    Public Sub GetWindowRect(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer) Implements IZPane.GetWindowRect
        ' The rectangle is fixed at 0, 0, 800, 600 here, whatever the window; IronCAD returns the
        ' pane's actual window rectangle.
        left = 0 : top = 0 : right = 800 : bottom = 600
    End Sub

    Public Sub ExportImage(file As String, format As eZImageFormat, w As Integer, h As Integer) Implements IZPane.ExportImage
        m_doc.WriteImage(file, "image " & format.ToString() & " " & w & "x" & h, w, h, m_doc.AllElements().Where(Function(e) e.Shown))
    End Sub

    ''' <summary>The pane's size in pixels (the view coordinates XformViewToModel takes).</summary>
    Public Sub GetViewExtents(ByRef w As Double, ByRef h As Double) Implements IZRender.GetViewExtents
        ' The size is always 800 x 600 here, while IronCAD reports the view's current size, which
        ' changes as the pane is resized.
        w = 800 : h = 600
    End Sub

    ''' <summary>
    ''' View (pixels of an 800 x 600 pane, 1 mm each) to model: the plane through the camera's target
    ''' facing the eye, the pane's right along view direction x up, its top along up.
    ''' </summary>
    Public Sub XformViewToModel(x As Double, y As Double, ByRef mx As Double, ByRef my As Double, ByRef mz As Double) Implements IZRender.XformViewToModel
        Dim cam As HostCamera = m_doc.Camera
        Dim c() As Double = cam.CenterOfInterest
        Dim d() As Double = {c(0) - cam.Position(0), c(1) - cam.Position(1), c(2) - cam.Position(2)}
        Dim u() As Double = MathUtil.Normalize(cam.Up)
        Dim r() As Double = MathUtil.Normalize(MathUtil.Cross(d, u))
        If Double.IsNaN(r(0)) OrElse (r(0) = 0 AndAlso r(1) = 0 AndAlso r(2) = 0) Then r = {1, 0, 0} : u = {0, 1, 0}
        Dim dx As Double = (x - 400) / 1000, dy As Double = (300 - y) / 1000
        mx = c(0) + r(0) * dx + u(0) * dy
        my = c(1) + r(1) * dx + u(1) * dy
        mz = c(2) + r(2) * dx + u(2) * dy
    End Sub
End Class
