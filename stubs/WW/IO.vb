' Stands in for the WW.Cad.IO namespace of the CadLib DXF/DWG library: DxfReader and DxfWriter read
' and write the DXF text format (group code / value pairs: HEADER $INSUNITS, the LAYER table,
' BLOCKS, ENTITIES, IMAGEDEF objects). DwgReader and DwgWriter stand in for the binary DWG format
' with the same model in the same text form.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Objects
Imports WW.Cad.Model.Tables
Imports WW.Math

Namespace WW.Cad.IO

    Public NotInheritable Class DxfReader
        Private ReadOnly m_cCodes As New List(Of Integer)
        Private ReadOnly m_cValues As New List(Of String)
        Private m_i As Integer
        Private ReadOnly m_cModel As New DxfModel
        Private ReadOnly m_cImageDefs As New Dictionary(Of String, DxfImageDef)(StringComparer.OrdinalIgnoreCase)

        Private Sub New(ByVal strFile As String)
            Dim b = File.ReadAllBytes(strFile)
            Dim strText As String
            Try
                strText = New UTF8Encoding(False, True).GetString(b)
            Catch ex As DecoderFallbackException
                strText = Encoding.GetEncoding(28591).GetString(b)
            End Try
            ' This stub throws on binary DXF, unlike CadLib's DxfReader, which reads binary DXF as
            ' well as text DXF.
            If strText.StartsWith("AutoCAD Binary DXF") Then Throw New InvalidDataException("Binary DXF is not read: " & strFile)
            Dim lines = strText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
            Dim k = 0
            While k + 1 < lines.Length
                Dim strCode = lines(k).Trim()
                If strCode = "" AndAlso k + 2 >= lines.Length Then Exit While
                Dim iCode As Integer
                If Not Integer.TryParse(strCode, NumberStyles.Integer, CultureInfo.InvariantCulture, iCode) Then
                    Throw New InvalidDataException("Not a DXF group code at line " & (k + 1) & " of " & strFile)
                End If
                Dim strValue = lines(k + 1).TrimEnd()
                If iCode <> 1 AndAlso iCode <> 3 Then strValue = strValue.Trim()
                m_cCodes.Add(iCode)
                m_cValues.Add(strValue)
                k += 2
            End While
        End Sub

        ''' <summary>Reads a DXF text file into a new model.</summary>
        Public Shared Function Read(ByVal strFile As String) As DxfModel
            Dim r As New DxfReader(strFile)
            r.Parse()
            Return r.m_cModel
        End Function

        Private Function Code() As Integer
            Return If(m_i < m_cCodes.Count, m_cCodes(m_i), 0)
        End Function

        Private Function Value() As String
            Return If(m_i < m_cValues.Count, m_cValues(m_i), "EOF")
        End Function

        Private Function IsMarker(ByVal strValue As String) As Boolean
            Return Code() = 0 AndAlso String.Equals(Value(), strValue, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub Parse()
            While m_i < m_cCodes.Count AndAlso Not IsMarker("EOF")
                If IsMarker("SECTION") Then
                    m_i += 1
                    Dim strName = If(Code() = 2, Value().ToUpperInvariant(), "")
                    m_i += 1
                    Select Case strName
                        Case "HEADER" : ParseHeader()
                        Case "TABLES" : ParseTables()
                        Case "BLOCKS" : ParseBlocks()
                        Case "ENTITIES" : ParseEntities(m_cModel.Entities)
                        Case "OBJECTS" : ParseObjects()
                    End Select
                    While m_i < m_cCodes.Count AndAlso Not IsMarker("ENDSEC")
                        m_i += 1
                    End While
                End If
                m_i += 1
            End While
            Resolve(m_cModel.Entities)
            For Each b In m_cModel.Blocks
                Resolve(b.Entities)
            Next
        End Sub

        Private Sub ParseHeader()
            While m_i < m_cCodes.Count AndAlso Not IsMarker("ENDSEC")
                If Code() = 9 AndAlso Value() = "$INSUNITS" AndAlso m_i + 1 < m_cCodes.Count Then
                    m_i += 1
                    m_cModel.Header.InsUnits = CType(DxfEntity.I(Value()), DrawingUnits)
                End If
                m_i += 1
            End While
        End Sub

        Private Sub ParseTables()
            While m_i < m_cCodes.Count AndAlso Not IsMarker("ENDSEC")
                If IsMarker("LAYER") Then
                    m_i += 1
                    Dim strName As String = Nothing
                    Dim iColor As Short = 7
                    While m_i < m_cCodes.Count AndAlso Code() <> 0
                        If Code() = 2 Then strName = Value()
                        If Code() = 62 Then iColor = CShort(DxfEntity.I(Value()))
                        m_i += 1
                    End While
                    If strName IsNot Nothing Then m_cModel.Layers(strName) = iColor
                Else
                    m_i += 1
                End If
            End While
        End Sub

        Private Sub ParseBlocks()
            While m_i < m_cCodes.Count AndAlso Not IsMarker("ENDSEC")
                If IsMarker("BLOCK") Then
                    m_i += 1
                    Dim strName = ""
                    Dim iFlags = 0
                    Dim cBase As New Point3D
                    While m_i < m_cCodes.Count AndAlso Code() <> 0
                        Select Case Code()
                            Case 2 : strName = Value()
                            Case 70 : iFlags = DxfEntity.I(Value())
                            Case Else : DxfEntity.ReadCoord(cBase, 10, Code(), Value())
                        End Select
                        m_i += 1
                    End While
                    Dim b As New DxfBlock(strName) With {.IsAnonymous = (iFlags And 1) = 1 OrElse strName.StartsWith("*"), .BasePoint = cBase}
                    ParseEntities(b.Entities)
                    Dim strUpper = strName.ToUpperInvariant()
                    If strUpper <> "*MODEL_SPACE" AndAlso Not strUpper.StartsWith("*PAPER_SPACE") Then m_cModel.Blocks.Add(b)
                Else
                    m_i += 1
                End If
            End While
        End Sub

        ''' <summary>Reads entities up to the ENDSEC or ENDBLK that closes them.</summary>
        Private Sub ParseEntities(ByVal target As DxfEntityCollection)
            While m_i < m_cCodes.Count
                If Code() <> 0 Then
                    m_i += 1
                ElseIf IsMarker("ENDSEC") OrElse IsMarker("EOF") Then
                    Exit Sub
                ElseIf IsMarker("ENDBLK") Then
                    m_i += 1
                    Exit Sub
                Else
                    target.Add(ReadEntity())
                End If
            End While
        End Sub

        Private Function ReadEntity() As DxfEntity
            Dim strType = Value().ToUpperInvariant()
            m_i += 1
            Dim e As DxfEntity
            Select Case strType
                Case "LINE" : e = New DxfLine
                Case "CIRCLE" : e = New DxfCircle
                Case "ARC" : e = New DxfArc
                Case "LWPOLYLINE" : e = New DxfLwPolyline
                Case "TEXT" : e = New DxfText
                Case "MTEXT" : e = New DxfMText
                Case "INSERT" : e = New DxfInsert
                Case "DIMENSION" : e = New DxfDimension
                Case "IMAGE" : e = New DxfImage
                ' Any other entity type is kept here only as its raw group codes. CadLib instead
                ' builds typed entities for many more kinds, such as ellipses and splines.
                Case Else : e = New DxfRawEntity(strType)
            End Select
            Dim bFollowers = strType = "POLYLINE"
            While m_i < m_cCodes.Count AndAlso Code() <> 0
                Dim c = Code(), v = Value()
                Select Case c
                    Case 5, 330
                    Case 102
                        If v.StartsWith("{") Then
                            While m_i + 1 < m_cCodes.Count AndAlso Not (Code() = 102 AndAlso Value() = "}")
                                m_i += 1
                            End While
                        End If
                    Case 8 : e.Layer = v
                    Case 62 : e.Color = New EntityColor(CShort(DxfEntity.I(v)))
                    Case 60 : e.Visible = DxfEntity.I(v) <> 1
                    Case 100
                        If v <> "AcDbEntity" Then e.ReadCode(c, v)
                    Case Else
                        If c = 66 AndAlso strType = "INSERT" Then bFollowers = DxfEntity.I(v) = 1
                        e.ReadCode(c, v)
                End Select
                m_i += 1
            End While
            If bFollowers Then
                Dim l = If(TypeOf e Is DxfInsert, CType(e, DxfInsert).Followers, CType(e, DxfRawEntity).Followers)
                While m_i < m_cCodes.Count AndAlso Code() = 0 AndAlso Not IsMarker("ENDSEC") AndAlso Not IsMarker("ENDBLK")
                    Dim f = ReadEntity()
                    l.Add(f)
                    If f.EntityType = "SEQEND" Then Exit While
                End While
            End If
            Return e
        End Function

        Private Sub ParseObjects()
            While m_i < m_cCodes.Count AndAlso Not IsMarker("ENDSEC")
                If IsMarker("IMAGEDEF") Then
                    m_i += 1
                    Dim d As New DxfImageDef(m_cModel)
                    Dim strHandle As String = Nothing
                    Dim sz As New Size2D, px As New Size2D(1, 1)
                    While m_i < m_cCodes.Count AndAlso Code() <> 0
                        Select Case Code()
                            Case 5 : strHandle = Value()
                            Case 1 : d.Filename = Value()
                            Case 10 : sz.X = DxfEntity.D(Value())
                            Case 20 : sz.Y = DxfEntity.D(Value())
                            Case 11 : px.X = DxfEntity.D(Value())
                            Case 21 : px.Y = DxfEntity.D(Value())
                            Case 280 : d.ImageIsLoaded = DxfEntity.I(Value()) = 1
                        End Select
                        m_i += 1
                    End While
                    d.Size = sz
                    d.DefaultPixelSize = px
                    m_cModel.Images.Add(d)
                    If strHandle IsNot Nothing Then m_cImageDefs(strHandle) = d
                Else
                    m_i += 1
                End If
            End While
        End Sub

        Private Sub Resolve(ByVal l As IEnumerable(Of DxfEntity))
            For Each e In l
                If TypeOf e Is DxfInsert Then
                    Dim ins = CType(e, DxfInsert)
                    If ins.BlockName IsNot Nothing Then ins.Block = m_cModel.Blocks(ins.BlockName)
                ElseIf TypeOf e Is DxfDimension Then
                    Dim d = CType(e, DxfDimension)
                    If d.BlockName IsNot Nothing Then d.Block = m_cModel.Blocks(d.BlockName)
                ElseIf TypeOf e Is DxfImage Then
                    Dim im = CType(e, DxfImage)
                    Dim def As DxfImageDef = Nothing
                    If im.ImageDefHandle IsNot Nothing AndAlso m_cImageDefs.TryGetValue(im.ImageDefHandle, def) Then im.ImageDef = def
                End If
            Next
        End Sub
    End Class

    Public NotInheritable Class DxfWriter
        Private Sub New()
        End Sub

        ''' <summary>Writes the model as a DXF text file (binary is not written: text either way).</summary>
        Public Shared Sub Write(ByVal strFile As String, ByVal model As DxfModel, ByVal binary As Boolean)
            Using w As New DxfTextWriter(strFile)
                w.WriteModel(model)
            End Using
        End Sub
    End Class

    Public NotInheritable Class DwgReader
        Private Sub New()
        End Sub

        ''' <summary>Reads a drawing that DwgWriter wrote (the DXF text form).</summary>
        Public Shared Function Read(ByVal strFile As String) As DxfModel
            Return DxfReader.Read(strFile)
        End Function
    End Class

    Public NotInheritable Class DwgWriter
        Private Sub New()
        End Sub

        ''' <summary>Writes the model in the DXF text form under the DWG file name.</summary>
        Public Shared Sub Write(ByVal strFile As String, ByVal model As DxfModel)
            DxfWriter.Write(strFile, model, False)
        End Sub
    End Class

    ''' <summary>Writes group code / value pairs and hands out handles and unique block names.</summary>
    Friend Class DxfTextWriter
        Implements IDisposable

        Private ReadOnly m_cWriter As StreamWriter
        Private m_iHandle As Integer = &H20
        Private ReadOnly m_cHandles As New Dictionary(Of Object, String)
        Private ReadOnly m_cBlockNames As New Dictionary(Of DxfBlock, String)

        Friend Sub New(ByVal strFile As String)
            m_cWriter = New StreamWriter(strFile, False, New UTF8Encoding(False))
            m_cWriter.NewLine = vbCrLf
        End Sub

        Friend Sub Write(ByVal code As Integer, ByVal value As String)
            m_cWriter.WriteLine(code.ToString(CultureInfo.InvariantCulture).PadLeft(3))
            m_cWriter.WriteLine(If(value, ""))
        End Sub

        Friend Sub Write(ByVal code As Integer, ByVal value As Double)
            Write(code, value.ToString("R", CultureInfo.InvariantCulture))
        End Sub

        Friend Sub Write(ByVal code As Integer, ByVal value As Integer)
            Write(code, value.ToString(CultureInfo.InvariantCulture).PadLeft(6))
        End Sub

        Friend Sub Write(ByVal code As Integer, ByVal p As Point3D)
            Write(code, p.X)
            Write(code + 10, p.Y)
            Write(code + 20, p.Z)
        End Sub

        Friend Function NewHandle() As String
            m_iHandle += 1
            Return m_iHandle.ToString("X")
        End Function

        Friend Function HandleOf(ByVal o As Object) As String
            Dim h As String = Nothing
            If Not m_cHandles.TryGetValue(o, h) Then
                h = NewHandle()
                m_cHandles(o) = h
            End If
            Return h
        End Function

        ''' <summary>The name the block is written under; the entity's own name when it has none.</summary>
        Friend Function BlockName(ByVal b As DxfBlock, ByVal strFallback As String) As String
            Dim s As String = Nothing
            If b IsNot Nothing AndAlso m_cBlockNames.TryGetValue(b, s) Then Return s
            If b IsNot Nothing Then Return b.Name
            Return strFallback
        End Function

        Friend Sub WriteModel(ByVal model As DxfModel)
            ' Every block the model holds or an entity refers to, each under a name of its own.
            Dim cBlocks As New List(Of DxfBlock)
            Dim cImages As New List(Of DxfImageDef)(model.Images)
            Dim cLayers As New Dictionary(Of String, Short)(model.Layers, StringComparer.OrdinalIgnoreCase)
            For Each b In model.Blocks
                CollectBlock(b, cBlocks)
            Next
            Collect(model.Entities, cBlocks, cImages, cLayers)
            Dim k = 0
            While k < cBlocks.Count
                Collect(cBlocks(k).Entities, cBlocks, cImages, cLayers)
                k += 1
            End While
            Dim cUsed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each b In cBlocks
                Dim strName = b.Name
                Dim n = 1
                While cUsed.Contains(strName)
                    n += 1
                    strName = b.Name & "_" & n
                End While
                cUsed.Add(strName)
                m_cBlockNames(b) = strName
            Next
            If Not cLayers.ContainsKey("0") Then cLayers("0") = 7

            Write(0, "SECTION")
            Write(2, "HEADER")
            Write(9, "$ACADVER")
            Write(1, "AC1015")
            Write(9, "$INSUNITS")
            Write(70, CInt(model.Header.InsUnits))
            Write(0, "ENDSEC")

            Write(0, "SECTION")
            Write(2, "TABLES")
            Write(0, "TABLE")
            Write(2, "LAYER")
            Write(5, NewHandle())
            Write(100, "AcDbSymbolTable")
            Write(70, cLayers.Count)
            For Each l In cLayers
                Write(0, "LAYER")
                Write(5, NewHandle())
                Write(100, "AcDbSymbolTableRecord")
                Write(100, "AcDbLayerTableRecord")
                Write(2, l.Key)
                Write(70, 0)
                Write(62, CInt(l.Value))
                Write(6, "CONTINUOUS")
            Next
            Write(0, "ENDTAB")
            Write(0, "ENDSEC")

            Write(0, "SECTION")
            Write(2, "BLOCKS")
            For Each b In cBlocks
                Write(0, "BLOCK")
                Write(5, NewHandle())
                Write(100, "AcDbEntity")
                Write(8, "0")
                Write(100, "AcDbBlockBegin")
                Write(2, m_cBlockNames(b))
                Write(70, If(b.IsAnonymous, 1, 0))
                Write(10, b.BasePoint)
                Write(3, m_cBlockNames(b))
                Write(1, "")
                For Each e In b.Entities
                    WriteEntity(e)
                Next
                Write(0, "ENDBLK")
                Write(5, NewHandle())
                Write(100, "AcDbEntity")
                Write(8, "0")
                Write(100, "AcDbBlockEnd")
            Next
            Write(0, "ENDSEC")

            Write(0, "SECTION")
            Write(2, "ENTITIES")
            For Each e In model.Entities
                WriteEntity(e)
            Next
            Write(0, "ENDSEC")

            Write(0, "SECTION")
            Write(2, "OBJECTS")
            For Each d In cImages
                Write(0, "IMAGEDEF")
                Write(5, HandleOf(d))
                Write(100, "AcDbRasterImageDef")
                Write(90, 0)
                Write(1, d.Filename)
                Write(10, d.Size.X)
                Write(20, d.Size.Y)
                Write(11, d.DefaultPixelSize.X)
                Write(21, d.DefaultPixelSize.Y)
                Write(280, If(d.ImageIsLoaded, 1, 0))
                Write(281, 0)
            Next
            Write(0, "ENDSEC")
            Write(0, "EOF")
        End Sub

        Private Shared Sub CollectBlock(ByVal b As DxfBlock, ByVal cBlocks As List(Of DxfBlock))
            If b IsNot Nothing AndAlso Not cBlocks.Contains(b) Then cBlocks.Add(b)
        End Sub

        Private Shared Sub Collect(ByVal l As IEnumerable(Of DxfEntity), ByVal cBlocks As List(Of DxfBlock), ByVal cImages As List(Of DxfImageDef), ByVal cLayers As Dictionary(Of String, Short))
            For Each e In l
                If Not cLayers.ContainsKey(e.Layer) Then cLayers(e.Layer) = 7
                If TypeOf e Is DxfInsert Then
                    CollectBlock(CType(e, DxfInsert).Block, cBlocks)
                    Collect(CType(e, DxfInsert).Followers, cBlocks, cImages, cLayers)
                ElseIf TypeOf e Is DxfDimension Then
                    CollectBlock(CType(e, DxfDimension).Block, cBlocks)
                ElseIf TypeOf e Is DxfImage Then
                    Dim d = CType(e, DxfImage).ImageDef
                    If d IsNot Nothing AndAlso Not cImages.Contains(d) Then cImages.Add(d)
                End If
            Next
        End Sub

        Private Sub WriteEntity(ByVal e As DxfEntity)
            Write(0, e.EntityType)
            Write(5, NewHandle())
            Write(100, "AcDbEntity")
            Write(8, e.Layer)
            If e.Color.Index <> 256 Then Write(62, CInt(e.Color.Index))
            If Not e.Visible Then Write(60, 1)
            e.WriteData(Me)
            Dim f As List(Of DxfEntity) = Nothing
            If TypeOf e Is DxfInsert Then f = CType(e, DxfInsert).Followers
            If TypeOf e Is DxfRawEntity Then f = CType(e, DxfRawEntity).Followers
            If f IsNot Nothing Then
                For Each x In f
                    WriteEntity(x)
                Next
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_cWriter.Dispose()
        End Sub
    End Class

End Namespace
