' An IronCAD extension data object that keeps a part's drill holes in step with triball copies and
' moves. After a copy, it attaches to the running IronCAD instance, converts the new element to a
' shape through XformIZElementToTShape on the active page, and has IPROActivePart create holes for
' it. After a move in the default configuration, it first deletes the holes the shape had created
' and then builds them again. Failures are shown in a message box and leave pvbHandled False. The
' menu, selection and persistence members do nothing beyond releasing the stream.
Imports System.Runtime.InteropServices
Imports interop
Imports interop.ICApiIronCAD
Imports NorveNix.IPROActivePart
Imports IPROGetICOpenDialogs
Imports IPRODrill
Imports System.Math
''' <summary>
''' With ClassInterfaceType.None, COM reaches this object only through the IronCAD interfaces listed
''' below.
''' </summary>
<Guid("B026E81E-B1A9-4B9E-9928-4000141982A1")> _
<ProgId("IPROActivePart.EDOMoveCopy")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class EDOMoveCopy
    Implements ICApiIronCAD.IZExtensionDataObject
    Implements ICApiIronCAD.IZEDOSelectionCallback
    Implements ICApiIronCAD.IZEDOTriballCallback
    Implements ICApiIronCAD.IZEDOInteractionCallback
    Implements ICApiIronCAD.IPersistStream

#Region "IZExtensionDataObject implementation"
    Public Sub OnDeselect(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnDeselect
    End Sub

    Public Sub OnSelect(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnSelect

    End Sub

    Public ReadOnly Property Description() As String Implements ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Description = "EDO for NorveNix"
        End Get
    End Property

    Public ReadOnly Property Developer() As String Implements ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Developer = "Prirevo Srl"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Name = "EDOMoveCopy"
        End Get
    End Property

    Public Sub OnInitialized(ByVal piElement As ICApiIronCAD.IZElement) Implements ICApiIronCAD.IZExtensionDataObject.OnInitialized
    End Sub

    Public Sub OnLoadCompleted(ByVal piElement As ICApiIronCAD.IZElement) Implements ICApiIronCAD.IZExtensionDataObject.OnLoadCompleted
    End Sub
#End Region

#Region "IZEDOTriballCallback implementation"
    ''' <summary>
    ''' No work is done before a copy; all hole handling happens in OnPostTriballCopy.
    ''' </summary>
    Public Sub OnPreTriballCopy(ByVal piElementToBeCopied As ICApiIronCAD.IZElement, ByRef pvbHandled As Boolean) Implements ICApiIronCAD.IZEDOTriballCallback.OnPreTriballCopy
    End Sub

    ''' <summary>
    ''' Gives the new copy its own holes. A failure is reported and pvbHandled then stays False.
    ''' </summary>
    Public Sub OnPostTriballCopy(ByVal piNewElement As ICApiIronCAD.IZElement, ByRef pvbHandled As Boolean) Implements ICApiIronCAD.IZEDOTriballCallback.OnPostTriballCopy
        Try
            Dim cIRONApplication As Object
            ' GetObject with an empty path attaches to an already running instance and raises an
            ' error if there is none, which lands in the Catch. The object is late-bound, so
            ' activepage is resolved at run time.
            cIRONApplication = GetObject(, "IronCAD.Application")
            If Not cIRONApplication Is Nothing Then
                Dim oTSHape As Object
                ' If the conversion returns Nothing, no holes are made and pvbHandled stays False
                ' without any message.
                oTSHape = XformIZElementToTShape(cIRONApplication.activepage, piNewElement)
                If Not oTSHape Is Nothing Then
                    Dim objIPROActivePart As New IPROActivePart
                    ' The drill routine receives both the converted shape and the IronCAD element
                    ' of the new copy.
                    objIPROActivePart.CreateHWDrills(oTSHape, piNewElement)
                    pvbHandled = True
                End If
            End If
        Catch ex As Exception
            MsgBox("The holes of the copy could not be made: " & ex.Message, MsgBoxStyle.Exclamation, "EDOMoveCopy")
        End Try
    End Sub

    ''' <summary>
    ''' The configuration lookup sits outside the Try. A failed cast of OwningDoc or a failing
    ''' configuration query therefore propagates to IronCAD instead of being shown in a message box.
    ''' </summary>
    Public Sub OnPostTriballMove(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbHandled As Boolean) Implements ICApiIronCAD.IZEDOTriballCallback.OnPostTriballMove
        Dim piZSceneDoc As ICApiIronCAD.IZSceneDoc
        piZSceneDoc = CType(piElement.OwningDoc, ICApiIronCAD.IZSceneDoc)
        Dim oCfgMngr As ICApiIronCAD.IZConfigurationMgr
        oCfgMngr = piZSceneDoc.ConfigurationMgr
        ' Holes are rebuilt only while the default configuration is active; any other
        ' configuration takes the Else branch.
        If oCfgMngr.ActiveConfiguration.IsDefault = True Then

            Try
                Dim cIRONApplication As Object
                cIRONApplication = GetObject(, "IronCAD.Application")
                If Not cIRONApplication Is Nothing Then
                    Dim oTSHape As Object
                    oTSHape = XformIZElementToTShape(cIRONApplication.activepage, piElement)
                    Dim objIPROActivePart As New IPROActivePart
                    ' The old holes are deleted first, so the part does not keep the holes from
                    ' its previous position next to the ones CreateHWDrills makes at the new
                    ' position.
                    objIPROActivePart.DeleteHolesCreatedByTShape(oTSHape)
                    objIPROActivePart.CreateHWDrills(oTSHape, piElement)
                    pvbHandled = True
                End If
            Catch ex As Exception
                MsgBox("The holes of the part could not be rebuilt after the move: " & ex.Message, MsgBoxStyle.Exclamation, "EDOMoveCopy")
            End Try
        Else
            ' In a non-default configuration, the move is reported as handled with no change to
            ' the holes.
            pvbHandled = True
        End If
    End Sub


    Public Sub OnPreTriballMove(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbHandled As Boolean) Implements ICApiIronCAD.IZEDOTriballCallback.OnPreTriballMove
    End Sub
#End Region

#Region "implementation of IPersist"
    ' IPersist implementations
    Public Sub GetClassID(ByRef pClassID As System.Guid) Implements ICApiIronCAD.IPersist.GetClassID

    End Sub

    Private Sub IPersistStream_GetClassID(ByRef pClassID As System.Guid) Implements ICApiIronCAD.IPersistStream.GetClassID

    End Sub

    ' IPersistStream implementation
    Public Sub GetSizeMax(ByRef pcbSize As ICApiIronCAD._ULARGE_INTEGER) Implements ICApiIronCAD.IPersistStream.GetSizeMax

    End Sub

    Public Sub IsDirty() Implements ICApiIronCAD.IPersistStream.IsDirty

    End Sub

    ''' <summary>
    ''' No state is restored; the stream reference is only released.
    ''' </summary>
    Public Sub Load(ByVal pstm As ICApiIronCAD.IStream) Implements ICApiIronCAD.IPersistStream.Load
        Marshal.ReleaseComObject(pstm)
    End Sub

    ''' <summary>
    ''' No state is written; the stream is released and fClearDirty is ignored.
    ''' </summary>
    Public Sub Save(ByVal pstm As ICApiIronCAD.IStream, ByVal fClearDirty As Integer) Implements ICApiIronCAD.IPersistStream.Save
        Marshal.ReleaseComObject(pstm)
    End Sub
#End Region

#Region "IZEDOSelectionCallback implementation"
    ''' <summary>
    ''' Both branches are empty, so no entry is ever added to the context menu, whatever the
    ''' selection type or element type.
    ''' </summary>
    Public Sub OnPopupMenu(ByVal piElement As ICApiIronCAD.IZElement, ByVal lHWND As Long, ByVal lClientX As Integer, ByVal lClientY As Integer, ByVal eSelType As ICApiIronCAD.eZSubSelectionType, ByVal piMenu As ICApiIronCAD.ZMenu, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnPopupMenu, ICApiIronCAD.IZEDOInteractionCallback.OnPopupMenu
        If eSelType = eZSubSelectionType.Z_SELECT_SHAPE And eSelType <> eZSubSelectionType.Z_SELECT_CHILD_ATTACHMENTPT Then
            If piElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

            Else

            End If

        End If
    End Sub

    ''' <summary>
    ''' Command 100 returns at once, and every other id falls through, so no menu command has any
    ''' effect.
    ''' </summary>
    Public Sub OnMenuCommand(ByVal piElement As ICApiIronCAD.IZElement, ByVal lCommandID As Integer) Implements ICApiIronCAD.IZEDOSelectionCallback.OnMenuCommand, ICApiIronCAD.IZEDOInteractionCallback.OnMenuCommand
        Select Case lCommandID
            Case 100
                Return
        End Select


    End Sub
#End Region

    ''' <summary>
    ''' Resizing through the sizebox triggers no hole handling.
    ''' </summary>
    Public Sub OnPostUISizeboxEdit(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOInteractionCallback.OnPostUISizeboxEdit

    End Sub
End Class
