Imports System.IO
Imports interop
Imports IPROTools

Namespace IPROTitleBlock

    ''' <summary>
    ''' The title block of a drawing: its fields (name -> value) are kept in the drawing's
    ''' attribute set IPRO_TitleBlock. A field is made from a text on the sheet and named after it.
    ''' </summary>
    Public Class TitleBlockEditor

        Friend Const SET_NAME As String = "IPRO_TitleBlock"

        ''' <summary>Fills the fields every drawing gets: file name, date and author.</summary>
        Public Sub FillPropertyFields(ByVal cApp As ICApiIronCAD.IZBaseApp, ByVal cDoc As ICApiIronCAD.IZDoc)
            Dim cFields As List(Of KeyValuePair(Of String, String)) = ReadFields(cDoc)
            SetField(cFields, "FileName", Path.GetFileName(cDoc.Name))
            SetField(cFields, "Date", Now.ToString("yyyy-MM-dd"))
            SetField(cFields, "Author", Environment.UserName)
            WriteFields(cDoc, cFields)
        End Sub

        ''' <summary>Every text selected on the active sheet becomes a field (empty at first).</summary>
        Public Sub SetTitleBlockFields(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cDoc As ICApiIronCAD.IZDoc = cApp.ActiveDoc
            Dim cFields As List(Of KeyValuePair(Of String, String)) = ReadFields(cDoc)
            Dim cSheet As ICApiIronCAD.IZTDSheet = CType(cDoc, ICApiIronCAD.IZDrawingDoc).ActiveSheet
            Dim arrSelected As Object = cSheet.SelectionMgr.GetSelectedElements
            If arrSelected Is Nothing Then Exit Sub
            For Each objElement As Object In arrSelected
                Dim cElement As ICApiIronCAD.IZElement = CType(objElement, ICApiIronCAD.IZElement)
                If cElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_TECHDWG_TEXT AndAlso cFields.FindIndex(Function(f) f.Key = cElement.Name) < 0 Then
                    cFields.Add(New KeyValuePair(Of String, String)(cElement.Name, ""))
                End If
            Next
            WriteFields(cDoc, cFields)
        End Sub

        ''' <summary>Drops the unused fields of the active drawing: those that hold no value.</summary>
        Public Sub PurgeStyles(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cDoc As ICApiIronCAD.IZDoc = cApp.ActiveDoc
            If cDoc Is Nothing OrElse cDoc.Type <> ICApiIronCAD.eZDocType.Z_DRAWING Then Exit Sub
            Dim cFields As List(Of KeyValuePair(Of String, String)) = ReadFields(cDoc)
            cFields.RemoveAll(Function(f) f.Value Is Nothing OrElse f.Value.Trim = "")
            WriteFields(cDoc, cFields)
        End Sub

        ''' <summary>Shows the fields of the active drawing in a grid; OK keeps what the user left.</summary>
        Public Sub StartTitleBlockEditor(ByVal objIC As Object)
            Dim cApp As ICApiIronCAD.IZBaseApp = CType(objIC, ICApiIronCAD.IZBaseApp)
            Dim cDoc As ICApiIronCAD.IZDoc = cApp.ActiveDoc
            If cDoc Is Nothing OrElse cDoc.Type <> ICApiIronCAD.eZDocType.Z_DRAWING Then Exit Sub
            Using dlg As New dlgToolTable("Title Block", New String() {"Field", "Value"}, True)
                For Each cField As KeyValuePair(Of String, String) In ReadFields(cDoc)
                    dlg.grid.Rows.Add(cField.Key, cField.Value)
                Next
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cFields As New List(Of KeyValuePair(Of String, String))
                For Each strRow As String() In dlg.Rows
                    If strRow(0).Trim <> "" Then cFields.Add(New KeyValuePair(Of String, String)(strRow(0).Trim, strRow(1)))
                Next
                WriteFields(cDoc, cFields)
            End Using
        End Sub

        Private Shared Sub SetField(ByVal cFields As List(Of KeyValuePair(Of String, String)), ByVal strName As String, ByVal strValue As String)
            Dim i As Integer = cFields.FindIndex(Function(f) f.Key = strName)
            If i >= 0 Then cFields(i) = New KeyValuePair(Of String, String)(strName, strValue) Else cFields.Add(New KeyValuePair(Of String, String)(strName, strValue))
        End Sub

        ''' <summary>The drawing's fields in their order; none when the set is missing.</summary>
        Friend Shared Function ReadFields(ByVal cDoc As ICApiIronCAD.IZDoc) As List(Of KeyValuePair(Of String, String))
            Dim cFields As New List(Of KeyValuePair(Of String, String))
            Dim cSet As ICApiIronCAD.IZAttributeSet = CType(cDoc, ICApiIronCAD.IZSceneDoc).AttributeMgr.GetAttributeSet(SET_NAME)
            If cSet Is Nothing Then Return cFields
            For Each cAtt As ICApiIronCAD.IZAttribute In Attributes(cSet)
                cFields.Add(New KeyValuePair(Of String, String)(cAtt.AttributeName, CStr(cAtt.AttributeValue)))
            Next
            Return cFields
        End Function

        Private Shared Sub WriteFields(ByVal cDoc As ICApiIronCAD.IZDoc, ByVal cFields As List(Of KeyValuePair(Of String, String)))
            Dim cMgr As ICApiIronCAD.ZAttributeMgr = CType(cDoc, ICApiIronCAD.IZSceneDoc).AttributeMgr
            If cMgr.GetAttributeSet(SET_NAME) IsNot Nothing Then cMgr.RemoveAttributeSet(SET_NAME)
            Dim cSet As ICApiIronCAD.IZAttributeSet = cMgr.CreateAttributeSet(SET_NAME)
            For Each cField As KeyValuePair(Of String, String) In cFields
                cSet.Add(cField.Key, cField.Value, False)
            Next
        End Sub

    End Class

End Namespace
