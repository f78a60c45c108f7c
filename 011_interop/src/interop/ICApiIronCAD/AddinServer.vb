Namespace interop.ICApiIronCAD
	''' <summary>
	''' An add-in server that IronCAD loads at its start: InitSelf is called once with the site
	''' that gives the application, DeInitSelf when IronCAD shuts down.
	''' </summary>
	Public Interface IZAddinServer
		Sub InitSelf(ByVal piAddinSite As ZAddinSite)
		Sub DeInitSelf()
	End Interface

	''' <summary>
	''' Handed to IZAddinServer.InitSelf. The host sets Application before it calls InitSelf.
	''' </summary>
	Public Class ZAddinSite
		Public Overridable Property Application() As IZBaseApp
	End Class

	''' <summary>
	''' The application's events. An add-in assigns the application object to a WithEvents field
	''' of this type, so the host's application derives from this class and raises the events
	''' through the Raise methods.
	''' </summary>
	Public Class ZAppEventsObj
		Public Event DocumentWithFrameOpened(ByVal piNewDoc As IZDoc)

		Public Sub RaiseDocumentWithFrameOpened(ByVal piNewDoc As IZDoc)
			RaiseEvent DocumentWithFrameOpened(piNewDoc)
		End Sub
	End Class

	''' <summary>
	''' A command (toolbar button) of an add-in: the host raises OnUpdate to ask whether it is
	''' Enabled and OnClick when it is clicked.
	''' </summary>
	Public Class ZCommandHandler
		Public Event OnClick()
		Public Event OnUpdate()

		Public Overridable Property Enabled() As Boolean

		Public Sub RaiseOnClick()
			RaiseEvent OnClick()
		End Sub

		Public Sub RaiseOnUpdate()
			RaiseEvent OnUpdate()
		End Sub
	End Class

	''' <summary>
	''' What IZSceneDocUtility.RayTest casts: a ray from RayPoint along RayDirection, RayRadius
	''' wide, giving at most MaxHitNumber results.
	''' </summary>
	Public Class ZRayTestContext
		Public Property RayPoint() As ZMathPoint
		Public Property RayDirection() As ZMathVector
		Public Property RayRadius() As Double
		Public Property MaxHitNumber() As Integer
		''' <summary>Bits of eyeRayTestReqType.</summary>
		Public Property RayTestRequestTypes() As Integer
		Public Property SortResults() As Boolean
		Public Property ChildElementToIgnore() As IZElement
	End Class

	Public Interface IZRayTestResult
		ReadOnly Property HitElement() As IZElement
		ReadOnly Property HitPoint() As ZMathPoint
		ReadOnly Property NormalDirection() As ZMathVector
		ReadOnly Property Type() As eZEntityType
	End Interface

	Public Interface IZRayTestEntityResult
		Inherits IZRayTestResult
	End Interface

	''' <summary>
	''' The extension data object an add-in attaches to an element (IZExtensibility).
	''' </summary>
	Public Interface IZExtensionDataObject
		ReadOnly Property Name() As String
		ReadOnly Property Description() As String
		ReadOnly Property Developer() As String
		Sub OnInitialized(ByVal piElement As IZElement)
		Sub OnLoadCompleted(ByVal piElement As IZElement)
	End Interface

	Public Interface IZEDOSelectionCallback
		Sub OnSelect(ByVal piElement As IZElement, ByRef pvbOverride As Boolean)
		Sub OnDeselect(ByVal piElement As IZElement, ByRef pvbOverride As Boolean)
		Sub OnPopupMenu(ByVal piElement As IZElement, ByVal lHWND As Long, ByVal lClientX As Integer, ByVal lClientY As Integer, ByVal eSelType As eZSubSelectionType, ByVal piMenu As ZMenu, ByRef pvbOverride As Boolean)
		Sub OnMenuCommand(ByVal piElement As IZElement, ByVal lCommandID As Integer)
	End Interface

	Public Interface IZEDOTriballCallback
		Sub OnPreTriballMove(ByVal piElement As IZElement, ByRef pvbHandled As Boolean)
		Sub OnPostTriballMove(ByVal piElement As IZElement, ByRef pvbHandled As Boolean)
		Sub OnPreTriballCopy(ByVal piElementToBeCopied As IZElement, ByRef pvbHandled As Boolean)
		Sub OnPostTriballCopy(ByVal piNewElement As IZElement, ByRef pvbHandled As Boolean)
	End Interface

	''' <summary>The pop-up menu an extension object adds entries to.</summary>
	Public Interface ZMenu
		''' <summary>lPosition -1 appends; lCommandID comes back in OnMenuCommand.</summary>
		Function InsertMenuItem(ByVal lPosition As Integer, ByVal lCommandID As Integer, ByVal eType As eZMenuEntryType) As IZMenuEntry
	End Interface

	Public Interface IZMenuEntry
		Property Text() As String
		Property Description() As String
	End Interface

	''' <summary>The stream IPersistStream loads from and saves to.</summary>
	Public Interface IStream
	End Interface

	Public Structure _ULARGE_INTEGER
		Public QuadPart As ULong
	End Structure

End Namespace
