' Stand-in for IronCAD, the CAD system the suite's add-ins run in (IronCAD itself is not rebuilt).
' IronCAD.exe does the host's part and no more: it loads the add-in servers registered for it and
' calls their InitSelf, opens a scene (the stand-in's own XML format) or a new one, raises the
' document events, plays the user's actions given on the command line (a catalogue drop, a
' double-click on a shape, a regenerate, a toolbar command), runs until an add-in calls Exit or its
' last window closes, then prints the element tree and saves the scene when asked.
'
'   IronCAD.exe [file] [-select A,B] [-drop ProgId.Method -on Name [-edge E | -face F |
'               -vertex x,y,z] [-point x,y,z] [-normal x,y,z] [-geometry circle -radius r] [-right]
'               [-alt] [-shift] [-shape Name]] [-dblclick Name] [-regen Name] [-command Name]
'               [-popup Name] [-menu Name:Entry] [-move Name:dx,dy,dz] [-copy Name:dx,dy,dz]
'               [-sizebox Name:l,w,h] [-save [file]] [-quiet] [-noaddins]
'
' The actions run in the order given. See README.md.
Imports System.Threading

Public Module Program

    Private s_servers As New List(Of Object)

    <STAThread>
    Public Function Main(args() As String) As Integer
        ' Started as 001 and 020 start it ("<Install>Bin\IronCAD.exe"), Mono takes the folder before
        ' the backslash for the program's: the assemblies are looked for where IronCAD.exe is.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveBeside
        Return Run(args)
    End Function

    ''' <summary>The folder of IronCAD.exe ("\" in the path it was started by separates too).</summary>
    Public Function ProgramFolder() As String
        Return IO.Path.GetDirectoryName(GetType(Program).Assembly.Location.Replace("\"c, "/"c))
    End Function

    Private Function ResolveBeside(sender As Object, e As ResolveEventArgs) As Reflection.Assembly
        Dim f As String = IO.Path.Combine(ProgramFolder(), New Reflection.AssemblyName(e.Name).Name & ".dll")
        Return If(IO.File.Exists(f), Reflection.Assembly.LoadFrom(f), Nothing)
    End Function

    Private Function Run(args() As String) As Integer
        Dim app As New HostApp()
        Dim file As String = Nothing
        Dim saveTo As String = Nothing, save As Boolean = False, quiet As Boolean = False, loadAddins As Boolean = True
        Dim actions As New List(Of String())
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i)
            If a.StartsWith("-") AndAlso a.Length > 1 Then
                Select Case a.ToLowerInvariant()
                    Case "-save"
                        save = True
                        If i + 1 < args.Length AndAlso Not args(i + 1).StartsWith("-") Then i += 1 : saveTo = args(i)
                    Case "-quiet" : quiet = True
                    Case "-noaddins" : loadAddins = False
                    Case "-right", "-alt", "-shift"
                        actions.Add({a.ToLowerInvariant()})
                    Case Else
                        If i + 1 >= args.Length Then Return Fail("missing value after " & a)
                        actions.Add({a.ToLowerInvariant(), args(i + 1)})
                        i += 1
                End Select
            ElseIf file Is Nothing Then
                file = a
            Else
                Return Fail("unexpected argument " & a)
            End If
            i += 1
        End While

        AddinLoader.LoadSuiteAssemblies()
        If loadAddins Then LoadServers(app)
        Dim doc As HostDoc = If(file Is Nothing, app.NewDoc(), app.OpenDoc(file))
        app.FireDocumentWithFrameOpened(doc)
        Pump(app)

        Dim rc As Integer = 0
        Dim drop As DropSpec = Nothing
        For Each act In actions
            If app.ExitRequested Then Exit For
            doc = If(app.ActiveDoc_, doc)
            Try
                Select Case act(0)
                    Case "-drop"
                        If drop IsNot Nothing Then rc = rc Or RunDrop(app, doc, drop)
                        drop = New DropSpec With {.Target = act(1)}
                    Case "-on", "-edge", "-face", "-vertex", "-point", "-normal", "-geometry", "-radius", "-shape", "-right", "-alt", "-shift"
                        If drop Is Nothing Then Return Fail(act(0) & " belongs to a -drop")
                        drop.Options(act(0)) = If(act.Length > 1, act(1), "1")
                    Case Else
                        If drop IsNot Nothing Then rc = rc Or RunDrop(app, doc, drop) : drop = Nothing
                        Select Case act(0)
                            Case "-select"
                                doc.SelectElements(act(1).Split(","c).Select(Function(n) Need(doc, n)))
                            Case "-dblclick"
                                Dim s As HostShape = Need(doc, act(1))
                                Dim obj As Object = BehaviourOf(s)
                                CallByName(obj, "DblClick", CallType.Method, s, CLng(0), CLng(0))
                            Case "-regen"
                                Regenerate(Need(doc, act(1)))
                            Case "-command"
                                app.ClickCommand(act(1))
                            Case "-popup"
                                For Each e In Need(doc, act(1)).PopupMenu().Entries
                                    Console.WriteLine("menu " & e.CommandId & " " & e.Text & If(e.Description <> "", " (" & e.Description & ")", ""))
                                Next
                            Case "-menu", "-move", "-copy", "-sizebox"
                                ' Name:value, split at the last colon.
                                Dim k As Integer = act(1).LastIndexOf(":"c)
                                If k <= 0 Then Return Fail(act(0) & " wants Name:value")
                                Dim s As HostShape = Need(doc, act(1).Substring(0, k))
                                Dim val As String = act(1).Substring(k + 1)
                                Select Case act(0)
                                    Case "-menu" : s.MenuCommand(val)
                                    Case "-move" : s.TriballMove(ParseVec(val))
                                    Case "-copy" : s.TriballCopy(ParseVec(val))
                                    Case "-sizebox" : s.SizeboxEdit(ParseVec(val))
                                End Select
                            Case Else
                                Return Fail("unknown option " & act(0))
                        End Select
                End Select
            Catch ex As Exception
                Console.Error.WriteLine("IronCAD: " & act(0) & " " & If(act.Length > 1, act(1), "") & ": " & Describe(ex))
                rc = 1
            End Try
            Pump(app)
        Next
        If drop IsNot Nothing AndAlso Not app.ExitRequested Then rc = rc Or RunDrop(app, doc, drop) : Pump(app)

        For Each s In s_servers
            Try
                CallByName(s, "DeInitSelf", CallType.Method)
            Catch ex As Exception
                Console.Error.WriteLine("IronCAD: DeInitSelf of " & s.GetType().FullName & ": " & Describe(ex))
            End Try
        Next
        app.FireAppDestroy()
        If Not quiet Then
            For Each d In app.Docs
                TreePrinter.Print(d, Console.Out)
            Next
        End If
        If save Then
            doc = If(app.ActiveDoc_, doc)
            Dim target As String = If(saveTo, doc.Path)
            If String.IsNullOrEmpty(target) Then Return Fail("-save needs a file for a new scene")
            SceneFile.Save(doc, target)
            If Not quiet Then Console.WriteLine("saved " & target)
        End If
        Return rc
    End Function

    Private Function Fail(msg As String) As Integer
        Console.Error.WriteLine("IronCAD: " & msg)
        Return 2
    End Function

    Private Function Describe(ex As Exception) As String
        While TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        End While
        Return ex.GetType().Name & ": " & ex.Message & vbLf & ex.StackTrace
    End Function

    Private Function Need(doc As HostDoc, name As String) As HostShape
        Dim s As HostShape = doc.FindByName(name)
        If s Is Nothing Then Throw New ArgumentException("no element " & name & " in the scene")
        Return s
    End Function

    ''' <summary>Creates the add-in servers registered for loading at start and calls their InitSelf.</summary>
    Private Sub LoadServers(app As HostApp)
        For Each id In AddinLoader.RegisteredServers(app.ApiVersion)
            Try
                Dim obj As Object = AddinLoader.CreateAddinObject(id)
                s_servers.Add(obj)
                app.InitServer(obj)
            Catch ex As Exception
                Console.Error.WriteLine("IronCAD: add-in " & id & ": " & Describe(ex))
            End Try
        Next
    End Sub

    ''' <summary>Lets the windows the add-ins opened run until they close or an add-in calls Exit.</summary>
    Public Sub Pump(app As HostApp)
        ' Without any window (no display needed) there is nothing to run.
        If System.Windows.Forms.Application.OpenForms.Count = 0 Then Return
        Do
            System.Windows.Forms.Application.DoEvents()
            If app.ExitRequested Then Exit Do
            Dim open As Boolean = False
            For Each f As Form In System.Windows.Forms.Application.OpenForms
                If f IsNot app.FrameForm AndAlso f.Visible Then open = True
            Next
            If Not open Then Exit Do
            Thread.Sleep(15)
        Loop
    End Sub

    ''' <summary>The add-in object bound to the shape as its behaviour.</summary>
    Private Function BehaviourOf(s As HostShape) As Object
        If s.Behaviour = "" Then Throw New ArgumentException(s.Name & " has no behaviour bound by an add-in")
        Return AddinLoader.CreateAddinObject(s.Behaviour)
    End Function

    ''' <summary>Regenerates a shape: PreUpdate, Update and PostUpdate of its behaviour (those it has), then its own Update.</summary>
    Public Sub Regenerate(s As HostShape)
        If s.Behaviour <> "" Then
            Dim obj As Object = BehaviourOf(s)
            For Each m In {"PreUpdate", "Update", "PostUpdate"}
                If obj.GetType().GetMethods().Any(Function(x) String.Equals(x.Name, m, StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters().Length = 1) Then
                    CallByName(obj, m, CallType.Method, s)
                End If
            Next
        End If
        s.Update()
    End Sub

    Private Class DropSpec
        Public Target As String
        Public Options As New Dictionary(Of String, String)
    End Class

    ''' <summary>A catalogue drop: ProgId.Method called with a hook built from the options.</summary>
    Private Function RunDrop(app As HostApp, doc As HostDoc, spec As DropSpec) As Integer
        Try
            Dim dot As Integer = spec.Target.LastIndexOf("."c)
            If dot <= 0 Then Throw New ArgumentException("-drop wants ProgId.Method")
            Dim hook As HostHook = MakeHook(app, doc, spec.Options)
            Dim obj As Object = AddinLoader.CreateAddinObject(spec.Target.Substring(0, dot))
            Dim method As String = spec.Target.Substring(dot + 1)
            If String.Equals(method, "DropHook", StringComparison.OrdinalIgnoreCase) Then
                Dim shapeName As String = Nothing
                spec.Options.TryGetValue("-shape", shapeName)
                CallByName(obj, method, CallType.Method, If(shapeName Is Nothing, Nothing, Need(doc, shapeName)), hook)
            Else
                CallByName(obj, method, CallType.Method, hook)
            End If
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("IronCAD: -drop " & spec.Target & ": " & Describe(ex))
            Return 1
        End Try
    End Function

    Public Function MakeHook(app As HostApp, doc As HostDoc, o As Dictionary(Of String, String)) As HostHook
        Dim hook As New HostHook With {.App = app, .Doc = doc, .RightButtonDown = o.ContainsKey("-right"), .AltPressed = o.ContainsKey("-alt"), .ShiftPressed = o.ContainsKey("-shift")}
        Dim v As String = Nothing
        If o.TryGetValue("-on", v) Then
            Dim s As HostShape = Need(doc, v)
            Dim part As HostShape = If(s.OwnerPart, s)
            Dim ent As HostEntity = Nothing
            Dim vertex As String = Nothing
            Dim isEdge As Boolean = o.TryGetValue("-edge", v)
            If o.TryGetValue("-vertex", vertex) Then
                ' A vertex: the picked point is the vertex.
                hook.HitElementType = 1
                hook.PickPoint = ParseVec(vertex)
            ElseIf isEdge OrElse o.TryGetValue("-face", v) Then
                Dim list As List(Of HostEntity) = If(isEdge, part.Edges, part.Faces)
                ent = list.FirstOrDefault(Function(e) e.Name = v OrElse CStr(e.Id) = v)
                If ent Is Nothing Then ent = New HostEntity With {.Id = CInt(Val(v)), .Name = v, .Geometry = If(isEdge, "line", "plane")}
                hook.HitElementType = If(isEdge, 2, 3)
            Else
                hook.HitElementType = 3
            End If
            If o.TryGetValue("-geometry", v) Then ent = If(ent, New HostEntity) : ent.Geometry = v
            If o.TryGetValue("-radius", v) Then ent = If(ent, New HostEntity) : ent.Radius = ParseVec(v, 1)(0)
            ' The pick point: on a circle's rim, at a line's middle, at a face's point.
            If ent IsNot Nothing Then
                If ent.Geometry = "line" Then
                    hook.PickPoint = {(ent.Point(0) + ent.End(0)) / 2, (ent.Point(1) + ent.End(1)) / 2, (ent.Point(2) + ent.End(2)) / 2}
                ElseIf ent.Geometry = "circle" OrElse ent.Geometry = "arc" Then
                    Dim n() As Double = MathUtil.Normalize(ent.Normal)
                    Dim u() As Double = MathUtil.Normalize(MathUtil.Cross(n, If(Math.Abs(n(0)) < 0.9, {1.0, 0, 0}, {0, 1.0, 0})))
                    hook.PickPoint = {ent.Point(0) + u(0) * ent.Radius, ent.Point(1) + u(1) * ent.Radius, ent.Point(2) + u(2) * ent.Radius}
                Else
                    hook.PickPoint = ent.Point
                End If
                hook.PickNormal = ent.Normal
            End If
            If o.TryGetValue("-point", v) Then hook.PickPoint = ParseVec(v)
            If o.TryGetValue("-normal", v) Then hook.PickNormal = ParseVec(v)
            hook.Target = s
            hook.Hit = New HostHit With {.Hook = hook, .Element = s, .Entity = ent,
                .GeometryType = If(ent Is Nothing, 0, Ids.GeometryTypeOf(ent.Geometry)), .Radius = If(ent Is Nothing, 0, ent.Radius)}
        Else
            If o.TryGetValue("-point", v) Then hook.PickPoint = ParseVec(v)
            If o.TryGetValue("-normal", v) Then hook.PickNormal = ParseVec(v)
        End If
        Return hook
    End Function

End Module
