' Part of the IronCAD stand-in (see Program.vb): the application as the smart API sees it. It is
' the ZAppEventsObj the add-in servers hook (DocumentWithFrameOpened), the math utility, the export
' setups and the options; the add-in servers' commands are clicked by name.
Imports interop.ICApiIronCAD

Partial Public Class HostApp
    Inherits ZAppEventsObj
    Implements IZBaseApp, IZMathUtility, IZBaseAppSetups, IZBaseAppOptions, ZFrame, IZEnvironmentMgr, IZEnvironment,
        IZCatalogMgr, IZCatalog, ZGeneralOptions, IZDirectoriesOptions

    Public ReadOnly AppAttributeSets As New List(Of HostAttributeSet)
    Public ReadOnly CatalogEntries As New List(Of HostCatalogEntry)
    Public ReadOnly Iges As New HostExportSetup
    Public ReadOnly StepSetup As New HostExportSetup
    Public ReadOnly Stl As New HostExportSetup
    Public ReadOnly Wrl As New HostExportSetup
    Public ReadOnly Obj As New HostExportSetup
    ''' <summary>Toolbar commands by name (added with AddCommand, or the servers' ZCommandHandler fields).</summary>
    Public ReadOnly Commands As New Dictionary(Of String, ZCommandHandler)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Servers As New List(Of Object)

    ' ---- documents and events ------------------------------------------------------------------

    Public Sub FireDocumentCreated(d As HostDoc)
    End Sub

    Public Sub FireDocumentOpened(d As HostDoc)
    End Sub

    ''' <summary>Raised once a document's window is up (ZAppEventsObj.DocumentWithFrameOpened).</summary>
    Public Sub FireDocumentWithFrameOpened(d As HostDoc)
        Main.RaiseDocumentWithFrameOpened(CType(d, IZDoc))
    End Sub

    Public Sub FireDocumentPreClose(d As HostDoc)
    End Sub

    Public Sub FireDocumentClosed(d As HostDoc)
    End Sub

    Public Sub FireAppDestroy()
    End Sub

    ''' <summary>Calls InitSelf of an add-in server with a site on this application.</summary>
    Public Sub InitServer(server As Object)
        Main.Servers.Add(server)
        CType(server, IZAddinServer).InitSelf(New ZAddinSite With {.Application = Main})
    End Sub

    Public Sub AddCommand(name As String, handler As ZCommandHandler)
        Main.Commands(name) = handler
    End Sub

    ''' <summary>
    ''' Clicks a command: one added by name, or a ZCommandHandler field of a loaded server named so
    ''' (with or without its "cButton" prefix), or a toolbar command class named so. OnUpdate runs first; a disabled command is not clicked.
    ''' </summary>
    Public Sub ClickCommand(name As String)
        Dim h As ZCommandHandler = Nothing
        If Not Main.Commands.TryGetValue(name, h) Then
            For Each s In Main.Servers
                For Each f In s.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                    If Not GetType(ZCommandHandler).IsAssignableFrom(f.FieldType) Then Continue For
                    Dim n As String = f.Name.TrimStart("_"c)
                    If String.Equals(n, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(n, "cButton" & name, StringComparison.OrdinalIgnoreCase) Then
                        h = CType(f.GetValue(s), ZCommandHandler)
                    End If
                Next
            Next
        End If
        If h Is Nothing Then
            ' A toolbar command class of a loaded add-in, by its full name: made new, then Call.
            Dim t As Type = AddinLoader.FindClass(name)
            If t IsNot Nothing AndAlso t.GetMethod("Call") IsNot Nothing Then CallByName(Activator.CreateInstance(t), "Call", CallType.Method) : Return
        End If
        If h Is Nothing Then Throw New ArgumentException("no command " & name)
        h.RaiseOnUpdate()
        If Not h.Enabled Then Throw New InvalidOperationException("command " & name & " is disabled")
        h.RaiseOnClick()
    End Sub

    ' ---- IZBaseApp -----------------------------------------------------------------------------

    Private Property ZActiveDoc As IZDoc Implements IZBaseApp.ActiveDoc
        Get
            Return ActiveDoc_
        End Get
        Set(value As IZDoc)
            ActiveDoc_ = CType(value, HostDoc)
        End Set
    End Property

    Private ReadOnly Property ZFrame As ZFrame Implements IZBaseApp.Frame
        Get
            Return Main
        End Get
    End Property

    ''' <summary>
    ''' The readOnly_ and visible_ arguments are ignored in this stub, and any document is opened as
    ''' OpenDoc opens it, unlike IronCAD, which opens the file read-only when readOnly_ is True and
    ''' without a window when visible_ is False.
    ''' </summary>
    Private Function ZOpenFile2(file As String, readOnly_ As Boolean, visible_ As Boolean, ByRef alreadyOpen As Boolean) As IZDoc Implements IZBaseApp.OpenFile2
        alreadyOpen = Main.Docs.Any(Function(d) String.Equals(d.Path, file, StringComparison.OrdinalIgnoreCase))
        If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("cannot open " & file, file)
        Return OpenDoc(file)
    End Function

    Private ReadOnly Property ZProductType As eZProductType Implements IZBaseApp.ProductType
        Get
            Return eZProductType.Z_PT_IRONCAD
        End Get
    End Property

    Private ReadOnly Property ZType As eZAppType Implements IZBaseApp.Type
        Get
            Return eZAppType.Z_IRONCAD
        End Get
    End Property

    Private ReadOnly Property ZApiVersion As String Implements IZBaseApp.ApiVersion
        Get
            Return Main.ApiVersion
        End Get
    End Property

    Private ReadOnly Property ZAttributeMgr As ZAttributeMgr Implements IZBaseApp.AttributeMgr
        Get
            Return New HostAttributeMgr(Main.AppAttributeSets, Nothing)
        End Get
    End Property

    Private ReadOnly Property ZCatalogMgr As IZCatalogMgr Implements IZBaseApp.CatalogMgr
        Get
            Return Main
        End Get
    End Property

    Private ReadOnly Property ZEnvironmentMgr As IZEnvironmentMgr Implements IZBaseApp.EnvironmentMgr
        Get
            Return Main
        End Get
    End Property

    Public Function GetProcessID() As Integer Implements IZBaseApp.GetProcessID
        Return Process.GetCurrentProcess().Id
    End Function

    ''' <summary>
    ''' The readOnly_ argument is ignored in this stub, unlike IronCAD, which opens the file
    ''' read-only when it is True.
    ''' </summary>
    Private Function ZOpenFile(file As String, readOnly_ As Boolean) As IZDoc Implements IZBaseApp.OpenFile
        If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("cannot open " & file, file)
        Return OpenDoc(file)
    End Function

    ''' <summary>A new document; a template in the stand-in's format gives its content.</summary>
    Private Function ZOpenNewDoc(t As eZDocType, readOnly_ As Boolean, visible_ As Boolean, template As String) As IZSceneDoc Implements IZBaseApp.OpenNewDoc
        ' The readOnly_ and visible_ arguments are ignored in this stub, and every new document
        ' fires DocumentWithFrameOpened as if its window were shown, unlike IronCAD, which honours
        ' both flags.
        Dim kind As String = If(t = eZDocType.Z_DRAWING, "drawing", "scene")
        Dim tpl As HostDoc = SceneFile.TryLoad(Main, template)
        If tpl IsNot Nothing AndAlso tpl.Kind = kind Then
            tpl.Path = ""
            tpl.Name = If(kind = "drawing", "Drawing", "Scene") & (Main.Docs.Count + 1)
            Main.Docs.Add(tpl)
            ActiveDoc_ = tpl
            Main.FireDocumentWithFrameOpened(tpl)
            Return tpl
        End If
        Dim d As HostDoc = NewDoc(kind)
        Main.FireDocumentWithFrameOpened(d)
        Return d
    End Function

    ''' <summary>No previews of files here.</summary>
    Private ReadOnly Property ZFilePreview(file As String) As Object Implements IZBaseApp.FilePreview
        Get
            Return Nothing
        End Get
    End Property

    Private Sub ZExit() Implements IZBaseApp.Exit
        RequestExit()
    End Sub

    ' ---- ZFrame, environment, catalogue, options ----------------------------------------------

    Private ReadOnly Property ZHWND As Integer Implements ZFrame.HWND
        Get
            Return hwnd
        End Get
    End Property

    Private Property ZVisible As Boolean Implements ZFrame.Visible
        Get
            Return Main.Visible
        End Get
        Set(value As Boolean)
            Main.Visible = value
        End Set
    End Property

    Private Sub ZGetWindowRect(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer) Implements ZFrame.GetWindowRect
        Dim f As Form = FrameForm
        left = f.Left : top = f.Top : right = f.Right : bottom = f.Bottom
    End Sub

    Private ReadOnly Property ZActiveEnvironment As IZEnvironment Implements IZEnvironmentMgr.ActiveEnvironment
        Get
            Return Main
        End Get
    End Property

    Private ReadOnly Property ZEnvType As eZEnvType Implements IZEnvironment.EnvType
        Get
            Dim d As HostDoc = ActiveDoc_
            Return If(d IsNot Nothing AndAlso d.Kind = "drawing", eZEnvType.Z_ENV_DRAWING, eZEnvType.Z_ENV_SCENE)
        End Get
    End Property

    Private ReadOnly Property ZActiveCatalog As IZCatalog Implements IZCatalogMgr.ActiveCatalog
        Get
            Return Main
        End Get
    End Property

    Private Function ZAddEntry(item As Object) As IZCatalogEntry Implements IZCatalog.AddEntry
        Dim e As New HostCatalogEntry With {.Item = item}
        Main.CatalogEntries.Add(e)
        Return e
    End Function

    Private ReadOnly Property ZGeneral As ZGeneralOptions Implements IZBaseAppOptions.General
        Get
            Return Main
        End Get
    End Property

    Private ReadOnly Property ZDirectories As IZDirectoriesOptions Implements IZBaseAppOptions.Directories
        Get
            Return Main
        End Get
    End Property

    Private ReadOnly Property ZDialogPrecision As Integer Implements IZGeneralOptions.DialogPrecision
        Get
            Return Main.DialogPrecision
        End Get
    End Property

    ''' <summary>The working folder IronCAD's installer recorded, else the current folder.</summary>
    Private ReadOnly Property ZWorking As String Implements IZDirectoriesOptions.Working
        Get
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\IronCAD\IRONCAD " & CInt(Val(ApiVersion)) & ".0\Directories")
                Dim w As Object = If(k Is Nothing, Nothing, k.GetValue("Working"))
                Return If(w Is Nothing, Environment.CurrentDirectory, CStr(w))
            End Using
        End Get
    End Property

    ' ---- IZBaseAppSetups -----------------------------------------------------------------------

    Private Property ZSilentMode As Boolean Implements IZBaseAppSetups.SilentMode
        Get
            Return Main.SilentMode
        End Get
        Set(value As Boolean)
            Main.SilentMode = value
        End Set
    End Property

    Private ReadOnly Property ZIges As IZIgesExportSetup Implements IZBaseAppSetups.IgesExportSetup
        Get
            Return Main.Iges
        End Get
    End Property

    Private ReadOnly Property ZStep As IZStepExportSetup Implements IZBaseAppSetups.StepExportSetup
        Get
            Return Main.StepSetup
        End Get
    End Property

    Private ReadOnly Property ZStl As IZStlExportSetup Implements IZBaseAppSetups.StlExportSetup
        Get
            Return Main.Stl
        End Get
    End Property

    Private ReadOnly Property ZWrl As IZWrlExportSetup Implements IZBaseAppSetups.WrlExportSetup
        Get
            Return Main.Wrl
        End Get
    End Property

    Private ReadOnly Property ZObj As IZObjExportSetup Implements IZBaseAppSetups.ObjExportSetup
        Get
            Return Main.Obj
        End Get
    End Property

    ' ---- IZMathUtility -------------------------------------------------------------------------

    Private Function ZCreateMathMatrix(data As Object) As ZMathMatrix Implements IZMathUtility.CreateMathMatrix
        Dim m As New ZMathMatrix()
        If data IsNot Nothing Then m.Data = data
        Return m
    End Function

    Private Function ZCreateMathPoint(data As Object) As ZMathPoint Implements IZMathUtility.CreateMathPoint
        Dim c() As Double = HostShape.Coords(data)
        Return New ZMathPoint(c(0), c(1), c(2))
    End Function

    Private Function ZCreateMathVector(data As Object) As ZMathVector Implements IZMathUtility.CreateMathVector
        Dim c() As Double = HostShape.Coords(data)
        Return New ZMathVector(c(0), c(1), c(2))
    End Function

    Private Function ZCreateTranslationMathMatrix(v As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateTranslationMathMatrix
        Return New ZMathMatrix(MathUtil.FromAxisAngle(0, 0, 1, 0, v.X, v.Y, v.Z))
    End Function

    ''' <summary>The rigid motion taking the first point to the second and the first direction onto the second.</summary>
    Private Function ZCreateMathMatrixTransformPointVectorTo(p1 As IZMathPoint, v1 As IZMathVector, p2 As IZMathPoint, v2 As IZMathVector) As ZMathMatrix Implements IZMathUtility.CreateMathMatrixTransformPointVectorTo
        Dim a() As Double = MathUtil.Normalize({v1.X, v1.Y, v1.Z}), b() As Double = MathUtil.Normalize({v2.X, v2.Y, v2.Z})
        Dim axis() As Double = MathUtil.Cross(a, b)
        Dim ang As Double = Math.Atan2(MathUtil.Length(axis), MathUtil.Dot(a, b)) * 180 / Math.PI
        If MathUtil.Length(axis) < 1.0E-12 Then
            axis = MathUtil.Cross(a, If(Math.Abs(a(0)) < 0.9, {1.0, 0, 0}, {0, 1.0, 0}))
            If MathUtil.Dot(a, b) > 0 Then ang = 0
        End If
        Dim m() As Double = MathUtil.FromAxisAngle(0, 0, 1, 0, -p1.X, -p1.Y, -p1.Z)
        m = MathUtil.Multiply(m, MathUtil.FromAxisAngle(axis(0), axis(1), axis(2), ang, 0, 0, 0))
        m = MathUtil.Multiply(m, MathUtil.FromAxisAngle(0, 0, 1, 0, p2.X, p2.Y, p2.Z))
        Return New ZMathMatrix(m)
    End Function

End Class

Public Class HostCatalogEntry
    Implements IZCatalogEntry

    Public Property Item As Object
    Public Property Name As String = "" Implements IZCatalogEntry.Name
End Class

''' <summary>The settings of one export format, kept as they are set.</summary>
Public Class HostExportSetup
    Implements IZIgesExportSetup, IZStepExportSetup, IZStlExportSetup, IZWrlExportSetup, IZObjExportSetup

    Public Property AllSurfaceAsNurbs As Boolean Implements IZIgesExportSetup.AllSurfaceAsNurbs
    Public Property CustomizationFavor As eZIgesCustomizationFavor Implements IZIgesExportSetup.CustomizationFavor
    Public Property OutputFormat As eZIgesOutputFormat Implements IZIgesExportSetup.OutputFormat
    Public Property ExportUnit As eZSTEPExportUnit Implements IZStepExportSetup.ExportUnit
    Public Property Binary As Boolean Implements IZStlExportSetup.Binary
    Public Property EndOfLine As eZEndOfLineType Implements IZStlExportSetup.EndOfLine, IZWrlExportSetup.EndOfLine, IZObjExportSetup.EndOfLine
    Public Property VRML20 As Boolean Implements IZWrlExportSetup.VRML20
    Public Property ExportGZIP As Boolean Implements IZWrlExportSetup.ExportGZIP
    Public Property GroupObjectsByMaterial As Boolean Implements IZWrlExportSetup.GroupObjectsByMaterial, IZObjExportSetup.GroupObjectsByMaterial
    Public Property ConvertedImageType As eZVRMImageExportType Implements IZWrlExportSetup.ConvertedImageType
    Public Property JpegQuality As Integer Implements IZWrlExportSetup.JpegQuality
    Public Property MakeAllPolygonsVertex As Boolean Implements IZWrlExportSetup.MakeAllPolygonsVertex
    Public Property ResizeImage As Boolean Implements IZWrlExportSetup.ResizeImage
    Public Property MaxPixelNumForResizeImage As Integer Implements IZWrlExportSetup.MaxPixelNumForResizeImage
    Public Property MinimizeFileSize As Boolean Implements IZWrlExportSetup.MinimizeFileSize
    Public Property OutputBackground As Boolean Implements IZWrlExportSetup.OutputBackground
    Public Property OutputCamera As Boolean Implements IZWrlExportSetup.OutputCamera
    Public Property OutputLights As Boolean Implements IZWrlExportSetup.OutputLights
    Public Property OutputTextureData As Boolean Implements IZWrlExportSetup.OutputTextureData
    Public Property OutputTextureImage As Boolean Implements IZWrlExportSetup.OutputTextureImage
    Public Property OutputTextureManifest As Boolean Implements IZWrlExportSetup.OutputTextureManifest, IZObjExportSetup.OutputTextureManifest
    Public Property TextureConvertType As eZTextureConvertType Implements IZWrlExportSetup.TextureConvertType
    Public Property OutputMaterialFile As Boolean Implements IZObjExportSetup.OutputMaterialFile
    Public Property OutputTextureCoordinate As Boolean Implements IZObjExportSetup.OutputTextureCoordinate
    Public Property Tessellate As Boolean Implements IZObjExportSetup.Tessellate
    Public Property MaxVertexNumForTessellate As Integer Implements IZObjExportSetup.MaxVertexNumForTessellate
End Class
