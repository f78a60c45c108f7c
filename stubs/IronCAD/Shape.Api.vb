' Part of the IronCAD stand-in (see Program.vb): the element as the smart API (interop.ICApiIronCAD)
' sees it. One object answers every interface the add-ins cast an element to.
Imports interop.ICApiIronCAD

Partial Public Class HostShape
    Implements IZElement, IZPart, IZAssembly, IZSceneElement, IZPartProperty, IZConnectorMgr, IZExtensibility,
        IZSheetMetalPart, IZWire, IZExtrudeFeature, IZFacetPart, IZPartFeatureMgr, IZFeature, IZPattern, IZSizeBox, IZProfile

    Private m_childCursor As Integer
    Public Property FacetSmoothness As Integer

    ' ---- IZElement -----------------------------------------------------------------------------

    Private ReadOnly Property ZApplication As IZBaseApp Implements IZElement.Application
        Get
            Return Doc.App
        End Get
    End Property

    Private ReadOnly Property ZOwningDoc As IZSceneDoc Implements IZElement.OwningDoc
        Get
            Return Doc
        End Get
    End Property

    Private ReadOnly Property ZId As Integer Implements IZElement.Id
        Get
            Return Id
        End Get
    End Property

    Private Property ZName As String Implements IZElement.Name
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
            Doc.Modified = True
        End Set
    End Property

    ''' <summary>The smart API's element type of the element's kind.</summary>
    Public ReadOnly Property ElementType As eZElementType Implements IZElement.Type
        Get
            Select Case Kind
                Case "scene", "assembly" : Return eZElementType.Z_ELEMENT_ASSEMBLY
                Case "part" : Return eZElementType.Z_ELEMENT_PART
                Case "sheetmetal" : Return eZElementType.Z_ELEMENT_SHEETMETAL_PART
                Case "facet" : Return eZElementType.Z_ELEMENT_FACET_PART
                Case "wire" : Return eZElementType.Z_ELEMENT_WIRE
                Case "profile" : Return eZElementType.Z_ELEMENT_PROFILE_PART
                Case "pattern" : Return eZElementType.Z_ELEMENT_PATTERN
                Case "shape", "feature" : Return eZElementType.Z_ELEMENT_FEATURE_COMPOUND
                Case "text" : Return eZElementType.Z_ELEMENT_TECHDWG_TEXT
                Case Else : Return eZElementType.Z_ELEMENT_UNKNOWN
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Linked elements share the attributes of the element they are links of; the link groups are
    ''' brought in line first, so a write through a link's member holds with that member's changes.
    ''' </summary>
    Private ReadOnly Property ZAttributeMgr As ZAttributeMgr Implements IZElement.AttributeMgr
        Get
            Dim src As HostShape = If(LinkSource <> 0, Doc.FindById(LinkSource), Nothing)
            If src IsNot Nothing Then Doc.SyncLinks()
            Return New HostAttributeMgr(If(src, Me).AttributeSets, Doc)
        End Get
    End Property

    Public Function CustomPropMgr(Optional create As Boolean = True) As IZCustomPropMgr
        Return New HostCustomPropMgr(Me)
    End Function

    Private ReadOnly Property ZItem(create As Boolean) As IZCustomPropMgr Implements IZElement.Item
        Get
            Return CustomPropMgr()
        End Get
    End Property

    Private ReadOnly Property ZCustomPropMgr(Optional create As Boolean = True) As IZCustomPropMgr Implements IZElement.CustomPropMgr, IZElement.CustomProps, IZElement.CustomProp, IZElement.Custom, IZElement.CustomProperties, IZElement.IZCustomPropMgr
        Get
            Return CustomPropMgr()
        End Get
    End Property

    Private Function ZGetCustomProperties(Optional create As Boolean = True) As IZCustomPropMgr Implements IZElement.GetCustomProperties, IZElement.GetCustomPropMgr
        Return CustomPropMgr()
    End Function

    Private Function ZGetParent() As IZElement Implements IZElement.GetParent
        Return Parent
    End Function

    Private Function ZGetOwnerPart() As IZElement Implements IZElement.GetOwnerPart
        Return OwnerPart
    End Function

    Private Function ZGetChildren() As Object Implements IZElement.GetChildren
        Return Features.Cast(Of Object)().ToArray()
    End Function

    Private Function ZGetChildrenCount() As Integer Implements IZElement.GetChildrenCount
        Return Features.Count
    End Function

    Private Function ZGetFirstChild() As IZElement Implements IZElement.GetFirstChild
        m_childCursor = 0
        Doc.SyncLinks()
        Return ZGetNextChild()
    End Function

    Private Function ZGetNextChild() As IZElement Implements IZElement.GetNextChild
        If m_childCursor >= Children.Count Then Return Nothing
        m_childCursor += 1
        Return Children(m_childCursor - 1)
    End Function

    Private Function ZGetStateStatus(state As eZElementState) As Boolean Implements IZElement.GetStateStatus
        Select Case state
            Case eZElementState.Z_SUPPRESSED : Return Suppressed
            Case eZElementState.Z_HIDDEN : Return Hidden
            Case eZElementState.Z_NOFACE : Return Faces.Count = 0 AndAlso Not Size.Any(Function(x) x > 0)
            Case Else : Return True
        End Select
    End Function

    Private Sub ZSetSuppressState(suppress As Boolean) Implements IZElement.SetSuppressState
        Suppressed = suppress
        Doc.Modified = True
    End Sub

    Private Sub ZSetDirtyFlag(flag As eZDirtyFlag) Implements IZElement.SetDirtyFlag
        Doc.Modified = True
    End Sub

    Private Sub ZRemove() Implements IZElement.Remove
        Delete()
    End Sub

    Private Sub ZRemoveEx(flag As Boolean) Implements IZElement.RemoveEx
        Delete()
    End Sub

    ' ---- IZPart, IZAssembly, IZFacetPart ------------------------------------------------------

    Private Property ZBOMDescription As String Implements IZPart.BOMDescription, IZAssembly.BOMDescription
        Get
            Return BOMDescription
        End Get
        Set(value As String)
            BOMDescription = value
            Doc.Modified = True
        End Set
    End Property

    Private Property ZBOMPartNumber As String Implements IZPart.BOMPartNumber, IZAssembly.BOMPartNumber
        Get
            Return BOMPartNumber
        End Get
        Set(value As String)
            BOMPartNumber = value
            Doc.Modified = True
        End Set
    End Property

    Private Property ZIncludedInBOM As Boolean Implements IZPart.IncludedInBOM, IZAssembly.IncludedInBOM
        Get
            Return IncludedInBOM
        End Get
        Set(value As Boolean)
            IncludedInBOM = value
            Doc.Modified = True
        End Set
    End Property

    Private Property ZIsHidden As Boolean Implements IZPart.IsHidden, IZAssembly.IsHidden
        Get
            Return Hidden
        End Get
        Set(value As Boolean)
            Hidden = value
            Doc.Modified = True
        End Set
    End Property

    Private Property ZFacetSurfaceSmoothness As Integer Implements IZPart.FacetSurfaceSmoothness
        Get
            Return FacetSmoothness
        End Get
        Set(value As Integer)
            FacetSmoothness = value
        End Set
    End Property

    Private ReadOnly Property ZSurfaceFinish As ZSurfaceFinish Implements IZPart.SurfaceFinish, IZFacetPart.SurfaceFinish
        Get
            Return Finish
        End Get
    End Property

    Private Function ZGetBody(create As Boolean) As IZBody Implements IZPart.GetBody, IZWire.GetBody
        Return New HostBody(Me)
    End Function

    Private Function ZGetExternallyLinkedInfo(ByRef linked As Boolean) As String Implements IZPart.GetExternallyLinkedInfo, IZAssembly.GetExternallyLinkedInfo
        linked = ExternalFile <> ""
        Return ExternalFile
    End Function

    ''' <summary>Whether the boxes meet; info lists the parts at or under the other element that meet this one.</summary>
    Private Sub ZCheckInterference(other As IZElement, ByRef interference As Boolean, ByRef info As Object) Implements IZPart.CheckInterference
        Dim o As HostShape = TryCast(other, HostShape)
        interference = Geometry.Interfere(Me, o)
        Dim hits As New List(Of Object)
        If interference Then
            For Each s In o.Descendants(True)
                If {"part", "sheetmetal", "facet"}.Contains(s.Kind) AndAlso Geometry.Interfere(Me, s) Then hits.Add(s)
            Next
        End If
        info = New HostArray(hits)
    End Sub

    ''' <summary>
    ''' Model export: a plain file listing the element and what is under it, named as given plus the
    ''' format's extension (IronCAD adds it); a Wavefront file with its material file names that
    ''' file by its full path (mtllib), as IronCAD writes it.
    ''' </summary>
    Private Sub ZExport(file As String, modelType As eZModelType) Implements IZPart.Export, IZAssembly.Export
        Dim m As Integer = modelType
        ' In this stub the extension is chosen from the model type's number alone: up to 15 gives
        ' .sat, up to 31 gives .x_t, and higher numbers index the list. Numbers beyond its end all
        ' fall on .pdf, so 45 gives .pdf as 39 does.
        Dim ext As String = If(m <= 15, ".sat", If(m <= 31, ".x_t", {".igs", ".stp", ".stp", ".stl", ".wrl", ".obj", ".CATProduct", ".pdf"}(Math.Min(m - 32, 7))))
        ' In this stub the file holds only a text line naming the type and element, followed by
        ' the listed elements. IronCAD writes real model data in the chosen format.
        Doc.WriteOutput(file & ext, "model " & modelType.ToString() & " of " & Name, Descendants(True))
        If modelType = eZModelType.Z_MODEL_WAVEFRONG_OBJ AndAlso Doc.App.Main.Obj.OutputMaterialFile Then
            IO.File.AppendAllText(file & ext, "mtllib " & file & ".mtl" & vbLf)
            IO.File.WriteAllText(file & ".mtl", "newmtl " & Name & vbLf)
        End If
    End Sub

    Private Sub ZRegenerate() Implements IZPart.Regenerate, IZPart.Update, IZAssembly.Update
        ' Regenerate and both Update members only raise this counter in this stub, and no geometry
        ' is rebuilt. In IronCAD these calls recompute the part.
        UpdateCount += 1
    End Sub

    Private Sub ZAddChild(child As IZElement) Implements IZAssembly.AddChild
        CType(child, HostShape).MoveTo(Me)
    End Sub

    ''' <summary>
    ''' Adds the top elements of a scene file in the stand-in's format as children (a part named
    ''' after any other file; a missing file fails as IronCAD's import does); linked ones remember the file.
    ''' </summary>
    Public Function AddFromFile(file As String, linked As Boolean) As HostShape
        If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("cannot import " & file, file)
        Dim src As HostDoc = SceneFile.TryLoad(Doc.App, file)
        Dim top As HostShape
        If src IsNot Nothing AndAlso src.Root.Children.Count = 1 Then
            top = src.Root.Children(0).CloneTo(Me)
        ElseIf src IsNot Nothing Then
            top = AddChild("assembly", IO.Path.GetFileNameWithoutExtension(file))
            For Each c In src.Root.Children
                c.CloneTo(top)
            Next
        Else
            top = AddChild("part", IO.Path.GetFileNameWithoutExtension(file))
        End If
        If linked Then top.ExternalFile = file
        Return top
    End Function

    Private Function ZAddChildFromExternalFile(file As String, linked As Boolean) As IZElement Implements IZAssembly.AddChildFromExternalFile
        Return AddFromFile(file, linked)
    End Function

    Private Sub ZGetExpansionStateInBOM(ByRef expanded As Boolean) Implements IZAssembly.GetExpansionStateInBOM
        expanded = BOMExpanded
    End Sub

    Private Sub ZSetExpansionStateInBOM(expanded As Boolean, flag As Boolean) Implements IZAssembly.SetExpansionStateInBOM
        BOMExpanded = expanded
        Doc.Modified = True
    End Sub

    ''' <summary>Moves the children up to the parent and removes the assembly.</summary>
    Private Sub ZDisassemble() Implements IZAssembly.Disassemble
        For Each c In Children.ToList()
            c.MoveTo(Parent)
        Next
        Delete()
    End Sub

    ''' <summary>
    ''' In this stub each part under the assembly only gets its counter raised, and the flag is
    ''' ignored. IronCAD regenerates the parts' geometry here.
    ''' </summary>
    Private Sub ZRegenerateParts(flag As Boolean) Implements IZAssembly.RegenerateParts
        For Each d In Descendants(False).Where(Function(x) x.IsPart)
            d.UpdateCount += 1
        Next
    End Sub

    ' ---- IZSceneElement ------------------------------------------------------------------------

    Public Shared Function ToMatrix(m() As Double) As ZMathMatrix
        Return New ZMathMatrix(m)
    End Function

    Public Shared Function FromMatrix(m As IZMathMatrix) As Double()
        Return CType(m.Data, Double())
    End Function

    Private ReadOnly Property ZParameterMgr As IZParameterMgr Implements IZSceneElement.ParameterMgr
        Get
            Return New HostParameterMgr(Me)
        End Get
    End Property

    Private Function ZGetTransformToGlobal() As ZMathMatrix Implements IZSceneElement.GetTransformToGlobal
        Return ToMatrix(GlobalMatrix)
    End Function

    Private Function ZGetTransformToParent() As ZMathMatrix Implements IZSceneElement.GetTransformToParent, IZSceneElement.GetPositionTransform
        Return ToMatrix(PositionMatrix)
    End Function

    Private Sub ZSetTransformToParent(m As IZMathMatrix) Implements IZSceneElement.SetTransformToParent, IZSceneElement.SetPositionTransform
        PositionMatrix = FromMatrix(m)
    End Sub

    Private Function ZGetAnchorTransform() As ZMathMatrix Implements IZSceneElement.GetAnchorTransform
        Return ToMatrix(AnchorMatrix)
    End Function

    ''' <summary>count copies (or links), each placed by the matrix once more than the one before.</summary>
    Private Function MakeCopies(count As Integer, m As IZMathMatrix, asLink As Boolean) As Object
        Dim l As New List(Of Object)
        Dim step_() As Double = If(m Is Nothing, MathUtil.Identity(), FromMatrix(m))
        Dim pos() As Double = PositionMatrix
        For i As Integer = 1 To count
            pos = MathUtil.Multiply(pos, step_)
            Dim c As HostShape = CloneTo(If(Parent, Me), asLink)
            c.PositionMatrix = pos
            l.Add(c)
        Next
        If asLink AndAlso LinkSource = 0 Then LinkSource = Id
        Return l.ToArray()
    End Function

    Private Function ZCreateCopies(count As Integer, m As IZMathMatrix) As Object Implements IZSceneElement.CreateCopies
        Return MakeCopies(count, m, False)
    End Function

    Private Function ZCreateLinks(count As Integer, m As IZMathMatrix) As Object Implements IZSceneElement.CreateLinks
        Return MakeCopies(count, m, True)
    End Function

    ''' <summary>The other elements linked with this one.</summary>
    Public Function LinkedElements() As List(Of HostShape)
        If LinkSource = 0 AndAlso (Id = 0 OrElse Not Doc.AllElements().Any(Function(e) e.LinkSource = Id)) Then Return New List(Of HostShape)
        Dim src As Integer = If(LinkSource <> 0, LinkSource, Id)
        Return Doc.AllElements().Where(Function(e) e IsNot Me AndAlso (e.Id = src OrElse e.LinkSource = src)).ToList()
    End Function

    ''' <summary>The element itself first, then the elements linked with it.</summary>
    Private Function ZGetInternallyLinkedElements() As Object Implements IZSceneElement.GetInternallyLinkedElements
        Return {Me}.Concat(LinkedElements()).Cast(Of Object)().ToArray()
    End Function

    Private Function ZGetInternallyLinkedElementsCount() As Integer Implements IZSceneElement.GetInternallyLinkedElementsCount
        Return LinkedElements().Count
    End Function

    Private Sub ZUnlink() Implements IZSceneElement.Unlink
        LinkSource = 0
        Doc.Modified = True
    End Sub

    ' ---- IZPartProperty ------------------------------------------------------------------------

    Private Property ZMassDensity As Double Implements IZPartProperty.MassDensity
        Get
            Return Density
        End Get
        Set(value As Double)
            Density = value
            Doc.Modified = True
        End Set
    End Property

    Private Sub ZGetMaterialName(ByRef name As String, ByRef isDefault As Boolean) Implements IZPartProperty.GetMaterialName
        name = MaterialName
        isDefault = MaterialName = ""
    End Sub

    Private Sub ZSetMaterialName(name As String, Optional flag As Boolean = False) Implements IZPartProperty.SetMaterialName
        MaterialName = name
        Doc.Modified = True
    End Sub

    ''' <summary>Mass is density times the sizebox volume; the centre is the box's centre.</summary>
    Private Sub ZGetMassProperties(density As Double, flag As Boolean, accuracy As Double, ByRef mass As Double, ByRef center As Object, ByRef inertia As Object, ByRef products As Object) Implements IZPartProperty.GetMassProperties
        Dim sz() As Double = Size
        ' In this stub mass is density times the sizebox volume, and accuracy and flag are
        ' ignored. For example, a box of 2 by 3 by 4 with density 0.5 gives 12. IronCAD computes
        ' mass from the solid itself.
        mass = If(density > 0, density, Me.Density) * sz(0) * sz(1) * sz(2)
        Dim a As New HostAnalysis(Me)
        center = New Double() {a.CenterOfGravityX, a.CenterOfGravityY, a.CenterOfGravityZ}
        ' Inertia and products of inertia are always zeros in this stub. IronCAD returns values
        ' computed from the part's geometry.
        inertia = New Double() {0, 0, 0}
        products = New Double() {0, 0, 0}
    End Sub

    ' ---- IZConnectorMgr ------------------------------------------------------------------------

    Private Function ZGetConnectorsCount() As Integer Implements IZConnectorMgr.GetConnectorsCount
        Return Connectors.Count
    End Function

    Private Sub ZCreateConnector(t As eZConnectorType, name As String, m As IZMathMatrix) Implements IZConnectorMgr.CreateConnector
        Connectors.Add(New HostConnector With {.Id = If(Connectors.Count = 0, 1, Connectors.Max(Function(c) c.Id) + 1), .Name = name, .ConnectorType = t, .Matrix = If(m Is Nothing, MathUtil.Identity(), FromMatrix(m))})
        Doc.Modified = True
    End Sub

    Private Function ZGetConnectorIdByIndex(i As Integer) As Integer Implements IZConnectorMgr.GetConnectorIdByIndex
        Return Connectors(i).Id
    End Function

    Private Function ZGetConnectorNameByIndex(i As Integer) As String Implements IZConnectorMgr.GetConnectorNameByIndex
        Return Connectors(i).Name
    End Function

    Private Function ZGetConnectorTransformByIndex(i As Integer) As ZMathMatrix Implements IZConnectorMgr.GetConnectorTransformByIndex
        Return ToMatrix(Connectors(i).Matrix)
    End Function

    Private Sub ZSetConnectorTransform(id As Integer, m As IZMathMatrix) Implements IZConnectorMgr.SetConnectorTransform
        Connectors.First(Function(c) c.Id = id).Matrix = FromMatrix(m)
        Doc.Modified = True
    End Sub

    Private Sub ZSetConnectorTransformByIndex(i As Integer, m As IZMathMatrix) Implements IZConnectorMgr.SetConnectorTransformByIndex
        Connectors(i).Matrix = FromMatrix(m)
        Doc.Modified = True
    End Sub

    Private Sub ZRemoveConnectorByIndex(i As Integer) Implements IZConnectorMgr.RemoveConnectorByIndex
        Connectors.RemoveAt(i)
        Doc.Modified = True
    End Sub

    ' ---- IZExtensibility: extension data objects created from their ProgId -------------------

    Private Sub ZAddExtensionObject(progId As String, flag As Boolean) Implements IZExtensibility.AddExtensionObject
        If Extensions.ContainsKey(progId) Then Return
        AttachExtension(progId, False)
        Doc.Modified = True
    End Sub

    Private Function ZGetExtensionObject(progId As String, flag As Boolean) As Object Implements IZExtensibility.GetExtensionObject
        Dim o As Object = Nothing
        Extensions.TryGetValue(progId, o)
        Return o
    End Function

    Private Sub ZRemoveExtensionObject(progId As String, flag As Boolean) Implements IZExtensibility.RemoveExtensionObject
        Extensions.Remove(progId)
        Doc.Modified = True
    End Sub

    ' ---- the other element kinds ---------------------------------------------------------------

    Private ReadOnly Property ZIsFolded As Boolean Implements IZSheetMetalPart.IsFolded
        Get
            Return Folded
        End Get
    End Property

    Private ReadOnly Property ZThickness As Double Implements IZSheetMetalPart.Thickness
        Get
            Return SheetThickness
        End Get
    End Property

    ''' <summary>A wire's length: its line and circle edges, or else its sizebox length.</summary>
    Private Sub ZGetLength(ByRef length As Double) Implements IZWire.GetLength
        Dim l As Double = 0
        For Each e In Edges
            If e.Geometry = "line" Then l += MathUtil.Length({e.End(0) - e.Point(0), e.End(1) - e.Point(1), e.End(2) - e.Point(2)})
            If e.Geometry = "circle" Then l += 2 * Math.PI * e.Radius
        Next
        length = If(l > 0, l, Size(0))
    End Sub

    ''' <summary>An extrusion's cross section: the profile of its first profile component.</summary>
    Private ReadOnly Property ZCrossSection As IZProfile Implements IZExtrudeFeature.CrossSection
        Get
            Return Profile
        End Get
    End Property

    ''' <summary>An extrusion reaches its sizebox height forward and nothing backward.</summary>
    Private ReadOnly Property ZExtent(direction As eZExtrudeDirectionType) As Double Implements IZExtrudeFeature.Extent
        Get
            ' In this stub every direction except forward gives 0, and forward gives the sizebox
            ' height rather than an extent stored on the feature. IronCAD reports the extent the
            ' extrusion was defined with.
            Return If(direction = eZExtrudeDirectionType.Z_EXTRUDE_DIRECTION_FORWARD, Size(2), 0)
        End Get
    End Property

    Private Function ZGetFeaturesCount() As Integer Implements IZPartFeatureMgr.GetFeaturesCount
        Return Features.Count
    End Function

    Private Function ZGetFeatureAt(i As Integer) As IZElement Implements IZPartFeatureMgr.GetFeatureAt
        If i < 0 OrElse i >= Features.Count Then Return Nothing
        Return Children(i)
    End Function

    Private Sub ZCopyFeatureTo(target As IZElement) Implements IZFeature.CopyFeatureTo
        CloneTo(CType(target, HostShape))
    End Sub

    ''' <summary>A pattern's masters are its children that no other child is a link of... the first child.</summary>
    Private ReadOnly Property ZMasterShapesZArray As IZArray Implements IZPattern.MasterShapesZArray
        Get
            Return New HostArray(Children.Where(Function(c) c.LinkSource = 0).Cast(Of Object)())
        End Get
    End Property

    Private Function ZGetSlavesForGivenMasterZArray(master As IZElement) As IZArray Implements IZPattern.GetSlavesForGivenMasterZArray
        Dim m As HostShape = CType(master, HostShape)
        Return New HostArray(Children.Where(Function(c) c.LinkSource = m.Id).Cast(Of Object)())
    End Function

    Private ReadOnly Property ZLength As Double Implements IZSizeBox.Length
        Get
            Return Size(0)
        End Get
    End Property

    Private ReadOnly Property ZWidth As Double Implements IZSizeBox.Width
        Get
            Return Size(1)
        End Get
    End Property

    Private Sub ZReset(mode As Integer) Implements IZSizeBox.Reset
        ResetSizeBox()
    End Sub

    ''' <summary>A profile's curves go into its first component (a path).</summary>
    Private ReadOnly Property PathComponent As HostComponent
        Get
            If Comps.Count = 0 Then AddComponent(-3)
            Return Comps(0)
        End Get
    End Property

    Private Sub ZCreateLine(p1 As Object, p2 As Object, Optional flag As Integer = 0) Implements IZProfile.CreateLine
        Dim a() As Double = Coords(p1), b() As Double = Coords(p2)
        PathComponent.Record("line2", a(0), a(1), b(0), b(1))
    End Sub

    Private Sub ZCreateArc(center As Object, radius As Double, startAngle As Double, endAngle As Double, Optional flag As Integer = 0) Implements IZProfile.CreateArc
        Dim c() As Double = Coords(center)
        PathComponent.Record("arc2", c(0), c(1), radius, startAngle, endAngle)
    End Sub

    Private Sub ZCreateCircle(center As Object, radius As Double, Optional flag As Integer = 0) Implements IZProfile.CreateCircle
        Dim c() As Double = Coords(center)
        PathComponent.Record("circle", c(0), c(1), radius)
    End Sub

    ''' <summary>x, y, z of a math point or an array of numbers.</summary>
    Public Shared Function Coords(p As Object) As Double()
        Dim mp As IZMathPoint = TryCast(p, IZMathPoint)
        If mp IsNot Nothing Then Return {mp.X, mp.Y, mp.Z}
        Dim mv As IZMathVector = TryCast(p, IZMathVector)
        If mv IsNot Nothing Then Return {mv.X, mv.Y, mv.Z}
        Dim r(2) As Double
        Dim i As Integer = 0
        If TypeOf p Is IEnumerable Then
            For Each v In CType(p, IEnumerable)
                If i > 2 Then Exit For
                r(i) = CDbl(v)
                i += 1
            Next
        End If
        Return r
    End Function

End Class
