' Stand-in for DSOFile's OleDocumentPropertiesClass (Microsoft's "Dsofile.dll" OLE document
' properties reader, reached through its interop assembly Interop.Dsofile.dll): Open a file, read its
' custom document properties (each with Name, Value and Type), Close. The real reader takes them
' from an OLE compound file's property sets; the IronCAD stand-in's scene files are plain XML, so
' here the custom properties are the <property name=".." type="..">value</property> entries of the
' scene and of its top-level elements. Files of any other form have no custom properties.
Imports System.Xml.Linq

''' <summary>The property types DSOFile reports (dsoFilePropertyType).</summary>
Public Enum dsoFilePropertyType
    dsoPropertyTypeUnknown = 0
    dsoPropertyTypeString = 1
    dsoPropertyTypeLong = 2
    dsoPropertyTypeDouble = 3
    dsoPropertyTypeBool = 4
    dsoPropertyTypeDate = 5
End Enum

''' <summary>One custom document property.</summary>
Public Class CustomProperty
    Public Property Name As String
    Public Property Value As Object
    Public Property Type As dsoFilePropertyType
End Class

<System.Runtime.InteropServices.ProgId("DSOFile.OleDocumentProperties")> _
Public Class OleDocumentPropertiesClass

    Private m_strFile As String
    Private ReadOnly m_cProps As New List(Of CustomProperty)

    ''' <summary>Opens the file and reads its custom properties; a missing file throws, as the
    ''' real reader does. The read-only flag and the open options change nothing here.</summary>
    Public Sub Open(ByVal sfilename As String, Optional ByVal ReadOnly_ As Boolean = False, Optional ByVal Options As Integer = 0)
        If Not IO.File.Exists(sfilename) Then Throw New IO.FileNotFoundException("The document could not be opened.", sfilename)
        m_strFile = sfilename
        m_cProps.Clear()
        Dim doc As XDocument
        Try
            doc = XDocument.Load(sfilename)
        Catch ex As Exception
            Return
        End Try
        Dim holders As New List(Of XElement) From {doc.Root}
        holders.AddRange(doc.Root.Elements("element"))
        For Each h As XElement In holders
            For Each p As XElement In h.Elements("property")
                Dim a As XAttribute = p.Attribute("name")
                If a IsNot Nothing Then m_cProps.Add(MakeProperty(a.Value, If(p.Attribute("value")?.Value, p.Value)))
            Next
        Next
    End Sub

    Private Shared Function MakeProperty(ByVal name As String, ByVal text As String) As CustomProperty
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim l As Long, d As Double, b As Boolean, t As Date
        If Long.TryParse(text, Globalization.NumberStyles.Integer, inv, l) Then Return New CustomProperty With {.Name = name, .Value = CInt(Math.Max(Math.Min(l, Integer.MaxValue), Integer.MinValue)), .Type = dsoFilePropertyType.dsoPropertyTypeLong}
        If Double.TryParse(text, Globalization.NumberStyles.Float, inv, d) Then Return New CustomProperty With {.Name = name, .Value = d, .Type = dsoFilePropertyType.dsoPropertyTypeDouble}
        If Boolean.TryParse(text, b) Then Return New CustomProperty With {.Name = name, .Value = b, .Type = dsoFilePropertyType.dsoPropertyTypeBool}
        If Date.TryParse(text, inv, Globalization.DateTimeStyles.None, t) Then Return New CustomProperty With {.Name = name, .Value = t, .Type = dsoFilePropertyType.dsoPropertyTypeDate}
        Return New CustomProperty With {.Name = name, .Value = text, .Type = dsoFilePropertyType.dsoPropertyTypeString}
    End Function

    ''' <summary>The custom properties read by Open, in file order.</summary>
    Public ReadOnly Property CustomProperties As IEnumerable(Of CustomProperty)
        Get
            If m_strFile Is Nothing Then Throw New InvalidOperationException("No document is open.")
            Return m_cProps.AsReadOnly()
        End Get
    End Property

    Public Sub Close(Optional ByVal SaveBeforeClose As Boolean = False)
        m_strFile = Nothing
        m_cProps.Clear()
    End Sub

End Class
