' Part of the IronCAD stand-in (see Program.vb): the user's actions that IronCAD reports to the
' extension data objects the add-ins attach to elements (IZExtensibility): selecting and
' deselecting, the right-click menu and its commands, TriBall moves and copies, sizebox edits.
Imports interop.ICApiIronCAD

Partial Public Class HostShape

    ''' <summary>Attaches an extension object by its ProgId (kept by name when its class is missing).</summary>
    Public Function AttachExtension(progId As String, loaded As Boolean) As Object
        Dim o As Object
        Try
            o = AddinLoader.CreateAddinObject(progId)
        Catch ex As ArgumentException
            o = New HostMissingExtension With {.ProgId = progId}
        End Try
        Extensions(progId) = o
        Dim edo As IZExtensionDataObject = TryCast(o, IZExtensionDataObject)
        If edo IsNot Nothing Then
            If loaded Then edo.OnLoadCompleted(Me) Else edo.OnInitialized(Me)
        End If
        Return o
    End Function

    Public Function ExtensionsOf(Of T As Class)() As List(Of T)
        Return Extensions.Values.OfType(Of T)().ToList()
    End Function

    ''' <summary>A TriBall move by delta (global): pre and post callbacks; a handled pre move is not made.</summary>
    Public Sub TriballMove(delta() As Double)
        Dim handled As Boolean = False
        For Each cb In ExtensionsOf(Of IZEDOTriballCallback)()
            cb.OnPreTriballMove(Me, handled)
        Next
        If Not handled Then MoveBy(delta)
        Dim post As Boolean = False
        For Each cb In ExtensionsOf(Of IZEDOTriballCallback)()
            cb.OnPostTriballMove(Me, post)
        Next
        Doc.Modified = True
    End Sub

    ''' <summary>A TriBall copy shifted by delta, then selected: the copy carries the extension objects; Nothing when handled.</summary>
    Public Function TriballCopy(delta() As Double) As HostShape
        Dim handled As Boolean = False
        For Each cb In ExtensionsOf(Of IZEDOTriballCallback)()
            cb.OnPreTriballCopy(Me, handled)
        Next
        If handled Then Return Nothing
        Dim c As HostShape = CloneTo(If(Parent, Me))
        c.MoveBy(delta)
        ' As in IronCAD, the copy is what is selected afterwards (021's EDO takes it from there).
        Doc.SelectElements({c})
        Dim post As Boolean = False
        For Each cb In c.ExtensionsOf(Of IZEDOTriballCallback)()
            cb.OnPostTriballCopy(c, post)
        Next
        Return c
    End Function

    ''' <summary>The right-click menu: each extension object adds its entries.</summary>
    Public Function PopupMenu() As HostMenu
        Dim menu As New HostMenu
        Dim over As Boolean = False
        For Each o In Extensions.Values.ToList()
            menu.Current = o
            Dim sel As IZEDOSelectionCallback = TryCast(o, IZEDOSelectionCallback)
            Dim ia As IZEDOInteractionCallback = TryCast(o, IZEDOInteractionCallback)
            If sel IsNot Nothing Then
                sel.OnPopupMenu(Me, Doc.App.Main.hwnd, 0, 0, eZSubSelectionType.Z_SELECT_SHAPE, menu, over)
            ElseIf ia IsNot Nothing Then
                ia.OnPopupMenu(Me, Doc.App.Main.hwnd, 0, 0, eZSubSelectionType.Z_SELECT_SHAPE, menu, over)
            End If
        Next
        Return menu
    End Function

    ''' <summary>Chooses a menu entry (by its text or command id): OnMenuCommand of the object that added it.</summary>
    Public Sub MenuCommand(entry As String)
        Dim menu As HostMenu = PopupMenu()
        Dim e As HostMenuEntry = menu.Entries.FirstOrDefault(Function(x) String.Equals(x.Text, entry, StringComparison.OrdinalIgnoreCase) OrElse CStr(x.CommandId) = entry)
        If e Is Nothing Then Throw New ArgumentException("no menu entry " & entry & " on " & Name)
        Dim sel As IZEDOSelectionCallback = TryCast(e.Owner, IZEDOSelectionCallback)
        If sel IsNot Nothing Then sel.OnMenuCommand(Me, e.CommandId) Else CType(e.Owner, IZEDOInteractionCallback).OnMenuCommand(Me, e.CommandId)
    End Sub

    ''' <summary>The user drags the sizebox to a new size: OnPostUISizeboxEdit follows.</summary>
    Public Sub SizeboxEdit(newSize() As Double)
        Size = newSize
        Dim over As Boolean = False
        For Each cb In ExtensionsOf(Of IZEDOInteractionCallback)()
            cb.OnPostUISizeboxEdit(Me, over)
        Next
        Doc.Modified = True
    End Sub

End Class

Partial Public Class HostDoc

    ''' <summary>The user selects these elements: OnDeselect of those leaving, OnSelect of those coming (an override keeps one out).</summary>
    Public Sub SelectElements(elements As IEnumerable(Of HostShape))
        Dim wanted As List(Of HostShape) = elements.ToList()
        For Each s In Selection.ToList()
            If wanted.Contains(s) Then Continue For
            Dim over As Boolean = False
            For Each cb In s.ExtensionsOf(Of IZEDOSelectionCallback)()
                cb.OnDeselect(s, over)
            Next
            Selection.Remove(s)
        Next
        For Each s In wanted
            If Selection.Contains(s) Then Continue For
            Dim over As Boolean = False
            For Each cb In s.ExtensionsOf(Of IZEDOSelectionCallback)()
                cb.OnSelect(s, over)
            Next
            If Not over Then Selection.Add(s)
        Next
    End Sub

End Class

''' <summary>An extension object whose class is not loaded: kept by its ProgId.</summary>
Public Class HostMissingExtension
    Public Property ProgId As String
End Class

''' <summary>The right-click menu the extension objects fill.</summary>
Public Class HostMenu
    Implements ZMenu

    Public ReadOnly Entries As New List(Of HostMenuEntry)
    ''' <summary>The object adding entries now.</summary>
    Public Property Current As Object

    Public Function InsertMenuItem(position As Integer, commandId As Integer, t As eZMenuEntryType) As IZMenuEntry Implements ZMenu.InsertMenuItem
        Dim e As New HostMenuEntry With {.CommandId = commandId, .Owner = Current}
        If position < 0 OrElse position > Entries.Count Then Entries.Add(e) Else Entries.Insert(position, e)
        Return e
    End Function
End Class

Public Class HostMenuEntry
    Implements IZMenuEntry

    Public Property CommandId As Integer
    Public Property Owner As Object
    Public Property Text As String = "" Implements IZMenuEntry.Text
    Public Property Description As String = "" Implements IZMenuEntry.Description
End Class
