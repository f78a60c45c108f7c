' Handles two drag-and-drop actions in the IronCAD scene. One counts the parts in the active
' document. The other walks the document's elements to update code-generated parts. Each public
' handler gets the IronCAD application from the hook and runs the licence check. Only after that
' does it hand off to a Friend worker. Both workers share the recursive CountParts tally. The
' update path also builds a flattened element list, drops elements that another element reports as
' internally linked to it, and keeps default custom names in class fields for the length of the
' run.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports IPROSteels.CSteel
Imports SelreZo.CSteelCon
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports interop
Imports interop.ICApiIronCAD
Imports interop.IronCADCOMInterop
Imports MelneTo.ModRoutineGeneral
Imports ICADShapeFun

Partial Public Class ShapeUtils

#Region "Member variables"

#End Region


    Public Sub OnDragDropCountParts(ByVal pDragDropHook As Object)
        Dim cLic As New IPROMain.IPROLic
        Dim lDaysLeft As Long = 0
        Dim lTotalDays As Long = 0
        Dim bValidLic As Boolean = False

        'get the application pointer
        Dim cApp As Object = pDragDropHook.application
        Dim cIronCADApp As ICApiIronCAD.IZBaseApp = Nothing
        ' The hook's application may expose either ZIronCADApp or ZInovateApp. A failed late-bound
        ' lookup is swallowed so the second one can be tried. If both fail, cIronCADApp stays
        ' Nothing.
        Try
            cIronCADApp = cApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If cIronCADApp Is Nothing Then cIronCADApp = cApp.ZInovateApp
        Catch ex As Exception
        End Try

        ' Add-in builds accept only the results 1 and 4 from the add-in licence check. Every other
        ' result leaves bValidLic False.
        If cLic.IsIronCADAddinVersion = True Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(cIronCADApp)
                Case 1, 4
                    bValidLic = True
            End Select
        Else
            cLic.SilentMode = False
            lDaysLeft = cLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lTotalDays)

            ' The standalone licence counts as valid only when days left minus total days equals
            ' this fixed constant.
            If lDaysLeft - lTotalDays <> 15061985 Then
                bValidLic = False
            Else
                bValidLic = True
            End If
        End If


        cLic = Nothing

        If bValidLic = False Then
            Exit Sub
        End If
        ' Runs only after a passed check. A Nothing application is handled by the worker itself.
        CountPartsOfScene(pDragDropHook, cIronCADApp)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub CountPartsOfScene(ByVal pDragDropHook As Object, ByVal cIronCADApp As ICApiIronCAD.IZBaseApp)

        If cIronCADApp Is Nothing Then Exit Sub

        Try
            'get the active IronCAD scene document
            Dim cIZDoc As ICApiIronCAD.IZSceneDoc
            cIZDoc = cIronCADApp.ActiveDoc
            Dim cIZElem As ICApiIronCAD.IZElement = Nothing

            ' Only top-level children are walked here, and CountParts recurses into assemblies.
            ' The running total passes through an Integer copy because CountParts takes its count
            ' ByRef as Integer, while iNumParts is an Object.
            Dim iNumParts As Object = 0
            cIZElem = cIZDoc.GetFirstChild()
            Dim iCurrentPos As Integer
            Do Until cIZElem Is Nothing
                iCurrentPos = CInt(iNumParts)
                CountParts(cIZElem, iCurrentPos)
                iNumParts = iCurrentPos
                cIZElem = cIZDoc.GetNextChild()
            Loop

            Dim sMessage As String = My.Resources.SN_COUNTPART
            ' The resource text carries a %i placeholder, which is replaced by the final count.
            sMessage = sMessage.Replace("%i", iNumParts)
            MessageBox.Show(sMessage, "LorraRia")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "LorraRia")
        End Try

    End Sub
    ''' <summary>
    ''' Adds one for each part, sheet-metal part or facet part under the element, and recurses into
    ''' assemblies using each parent's own GetFirstChild/GetNextChild cursor. For example, an
    ''' assembly holding two parts and a sub-assembly with one sheet-metal part adds 3. The
    ''' assemblies themselves are not counted.
    ''' </summary>
    Private Sub CountParts(ByVal cIZelem As ICApiIronCAD.IZElement, ByRef iCount As Integer)
        If Not cIZelem Is Nothing Then
            If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART _
                Or cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART _
                Or cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                iCount = iCount + 1
            End If
            If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZChild As ICApiIronCAD.IZElement
                cIZChild = cIZelem.GetFirstChild()
                Do Until cIZChild Is Nothing
                    CountParts(cIZChild, iCount)
                    cIZChild = cIZelem.GetNextChild()
                Loop
            End If
        End If
    End Sub


    ''' <summary>
    ''' Uses the same application lookup and licence check as OnDragDropCountParts, then starts the
    ''' codegen update.
    ''' </summary>
    Public Sub OnDragDropUpdateIPROCodegenParts(ByVal pDragDropHook As Object)
        Dim cLic As New IPROMain.IPROLic
        Dim lDaysLeft As Long = 0
        Dim lTotalDays As Long = 0
        Dim bValidLic As Boolean = False

        'get the application pointer
        Dim cApp As Object = pDragDropHook.application
        Dim cIronCADApp As ICApiIronCAD.IZBaseApp = Nothing
        Try
            cIronCADApp = cApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If cIronCADApp Is Nothing Then cIronCADApp = cApp.ZInovateApp
        Catch ex As Exception
        End Try

        If cLic.IsIronCADAddinVersion = True Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(cIronCADApp)
                Case 1, 4
                    bValidLic = True
            End Select
        Else
            cLic.SilentMode = False
            lDaysLeft = cLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lTotalDays)

            If lDaysLeft - lTotalDays <> 15061985 Then
                bValidLic = False
            Else
                bValidLic = True
            End If
        End If


        cLic = Nothing

        If bValidLic = False Then
            Exit Sub
        End If
        UpdateCodeGenPartsOfScene(pDragDropHook, cApp, cIronCADApp)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub UpdateCodeGenPartsOfScene(ByVal pDragDropHook As Object, ByVal cApp As Object, ByVal cIronCADApp As ICApiIronCAD.IZBaseApp)

        If cIronCADApp Is Nothing Then Exit Sub

        Dim cProgresDlg As dlgUpdateParts = Nothing
        Try
            Dim cWindow As Win32HWNDWrapper
            Dim iWinNum As Integer
            Dim bRightbutton As Boolean
            cProgresDlg = New dlgUpdateParts

            'get the application pointer
            bRightbutton = pDragDropHook.RightButtonDown()
            ' The application's window handle is wrapped so the progress dialog is shown owned by
            ' the IronCAD window.
            iWinNum = cApp.hwnd
            cWindow = New Win32HWNDWrapper(iWinNum)

            'get the active IronCAD scene document
            Dim cIZDoc As ICApiIronCAD.IZSceneDoc
            cIZDoc = cIronCADApp.ActiveDoc
            Dim cIZElem As ICApiIronCAD.IZElement = Nothing

            ' A first counting pass sizes the progress bar: with N parts the maximum becomes N +
            ' 1.
            Dim iNumParts As Object = 0
            cIZElem = cIZDoc.GetFirstChild()
            Dim iCurrentPos As Integer
            Do Until cIZElem Is Nothing
                iCurrentPos = CInt(iNumParts)
                CountParts(cIZElem, iCurrentPos)
                iNumParts = iCurrentPos
                cIZElem = cIZDoc.GetNextChild()
            Loop

            cProgresDlg.Show(cWindow)
            cProgresDlg.ProgressBar.Maximum = iNumParts + 1
            cProgresDlg.ProgressBar.Refresh()
            cProgresDlg.Refresh()

            ' iNumParts is reset to zero before it is passed to UpdateIPROCodeGenParts for each
            ' element. The closing message shows whatever value it holds after the loop.
            iNumParts = 0


            ' The default custom names are held in class fields only for this run. Both the normal
            ' path and the error path clear and release them.
            m_cDefaultTitles = getDefaultCustomNames()
            m_cDefaultPartTitles = getDefaultCustomPartNames()
            m_cDefaultAssemblyTitles = getDefaultCustomAssemblyNames()


            cIZElem = cIZDoc.GetTopElement()

            ' The list starts at the top element and holds every descendant, parts included, not
            ' just assemblies.
            Dim cAssyList As ArrayList = GetAllAssemblyElements(cIZElem)

            For i As Integer = 0 To cAssyList.Count - 1
                Dim cIZAssy As ICApiIronCAD.IZElement = DirectCast(cAssyList.Item(i), IZElement)
                ' Update the codegen parts of this assembly
                UpdateIPROCodeGenParts(cApp, cIZAssy, iNumParts, cProgresDlg, bRightbutton)
            Next

            cAssyList.Clear()

            ' Closing is skipped if the dialog has already been disposed.
            If cProgresDlg.IsDisposed = False Then
                cProgresDlg.Close()
                cProgresDlg.Dispose()
            End If
            cProgresDlg = Nothing

            Dim sMessage As String = My.Resources.SNPARTUPDATED.Replace("%i", iNumParts)
            MessageBox.Show(sMessage, "LorraRia")

            m_cDefaultTitles.Clear()
            m_cDefaultAssemblyTitles.Clear()
            m_cDefaultPartTitles.Clear()
            m_cDefaultTitles = Nothing
            m_cDefaultAssemblyTitles = Nothing
            m_cDefaultPartTitles = Nothing

        Catch ex As Exception
            ' The error path repeats the cleanup with null checks, because the exception may come
            ' before the dialog or the name lists exist.
            If cProgresDlg IsNot Nothing AndAlso cProgresDlg.IsDisposed = False Then
                cProgresDlg.Close()
                cProgresDlg.Dispose()
            End If
            cProgresDlg = Nothing
            If m_cDefaultTitles IsNot Nothing Then m_cDefaultTitles.Clear()
            If m_cDefaultAssemblyTitles IsNot Nothing Then m_cDefaultAssemblyTitles.Clear()
            If m_cDefaultPartTitles IsNot Nothing Then m_cDefaultPartTitles.Clear()
            m_cDefaultTitles = Nothing
            m_cDefaultAssemblyTitles = Nothing
            m_cDefaultPartTitles = Nothing
            MessageBox.Show(ex.Message, "LorraRia")
        End Try

    End Sub
    ''' <summary>
    ''' A Nothing parent gives an empty list. Otherwise the parent comes first, followed by its
    ''' descendants in depth-first order, and then linked elements are filtered out.
    ''' </summary>
    Private Function GetAllAssemblyElements(ByVal cIZParent As ICApiIronCAD.IZElement) As ArrayList
        Dim cList As New ArrayList
        If Not cIZParent Is Nothing Then
            cList.Add(cIZParent)
            GetElementsFromAssembly(cIZParent, cList)
        End If
        RemoveLinkedFromList(cList)
        Return cList
    End Function
    ''' <summary>
    ''' Each child is added before its own children. So for an assembly holding P1 and a
    ''' sub-assembly S with P2, the list gains P1, S, P2 in that order.
    ''' </summary>
    Private Sub GetElementsFromAssembly(ByVal cIZParent As ICApiIronCAD.IZElement, ByVal cList As ArrayList)
        Dim cIZChild As ICApiIronCAD.IZElement
        cIZChild = cIZParent.GetFirstChild()
        Do Until cIZChild Is Nothing
            If Not cIZChild Is Nothing Then

                cList.Add(cIZChild)

                If cIZChild.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    GetElementsFromAssembly(cIZChild, cList)
                End If

            End If
            cIZChild = cIZParent.GetNextChild()
        Loop
    End Sub
    ''' <summary>
    ''' For each element still in the list, the entries from index 1 onward of its internally linked
    ''' collection are removed from the list by Id. The first entry is left alone. An element whose
    ''' cast or linked lookup fails is skipped. Example: with the list A, B, C, D, where A reports
    ''' links A, C, the result is A, B, D and the walk continues at B.
    ''' </summary>
    Private Sub RemoveLinkedFromList(ByRef cList As ArrayList)
        For i As Integer = 0 To cList.Count - 1

            ' The For bound is computed once, so this guard stops the loop after removals have
            ' shortened the list.
            If i > cList.Count - 1 Then Exit For
            Dim cIZElem As ICApiIronCAD.IZElement = DirectCast(cList.Item(i), IZElement)

            Try
                Dim cIZSceneElem As ICApiIronCAD.IZSceneElement = DirectCast(cIZElem, ICApiIronCAD.IZSceneElement)
                Dim cColl As Object = cIZSceneElem.GetInternallyLinkedElements()
                If cColl.length > 1 Then
                    For j As Integer = 1 To cColl.length - 1
                        Dim cIZElemInternal As ICApiIronCAD.IZElement = CType(cColl(j), ICApiIronCAD.IZElement)
                        Try
                            Dim iVal As Integer = cIZElemInternal.Id
                            RemoveElementFormList(cList, iVal)
                        Catch ex As Exception
                        End Try
                    Next
                End If
                ' Stops once the last remaining element has been handled.
                If i >= cList.Count - 1 Then Exit For
            Catch ex As Exception

            End Try

        Next
    End Sub
    ''' <summary>
    ''' Scans from the end and removes only the first match found there, so with repeated Ids just
    ''' the last occurrence is removed. Elements whose Id cannot be read are skipped.
    ''' </summary>
    Private Sub RemoveElementFormList(ByRef cList As ArrayList, ByVal iID As Integer)
        For i As Integer = cList.Count - 1 To 0 Step -1
            Dim cIZElem As ICApiIronCAD.IZElement = DirectCast(cList.Item(i), IZElement)
            Try
                If cIZElem.Id = iID Then
                    cList.RemoveAt(i)
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
