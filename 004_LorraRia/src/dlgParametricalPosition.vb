' Shows a shape's position and rotation as rounded numbers, as optional parameter expressions and
' as lock toggles, and writes edits back to the shape. Load reads the dialog precision and fills
' all three groups for position and then rotation. The Validating handlers check each expression
' field and enable Apply and OK only while no expression field carries an ErrorProvider message.
' Apply and OK call SetPosition and then SetRotation, which write through the shape's
' position-and-anchor component and refresh the shape and page. Shape must be assigned before the
' form loads, and Activated keeps that shape selected in the scene.
Imports IronCADCOMInterop

Public Class dlgParametricalPosition


#Region " Private Members "

    ''' <summary>
    ''' Late-bound shape that every read and write in the dialog goes through; assigned only through
    ''' the Shape property.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Decimal places used by Math.Round when the numeric fields are filled; read from the
    ''' application at load.
    ''' </summary>
    Private m_iPrecision As Integer

#End Region

#Region " Constructor "

    Sub New()

        ' Runs before InitializeComponent, so it happens before any control exists.
        setActiveLanguage()

        InitializeComponent()

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Write-only: the dialog never hands the shape back. It must be set before Load, because Load
    ''' calls members on it without a Nothing check, and a late-bound call on Nothing throws.
    ''' </summary>
    Public WriteOnly Property Shape() As Object
        Set(ByVal Value As Object)
            m_objShape = Value
        End Set
    End Property

#End Region

#Region " Events "

#Region " Form "

    Private Sub dlgParametricalPosition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Read first, because every Display method below rounds with it.
        m_iPrecision = m_objShape.application.dialogprecision

        ' The numeric values, then the expressions, then the locks are filled, for position and
        ' then for rotation; nothing is written to the shape here.
        Me.DisplayPosition()
        Me.DisplayPosParameters()
        Me.DisplayPosLocks()
        Me.DisplayRotation()
        Me.DisplayRotParameters()
        Me.DisplayRotLocks()

    End Sub

    Private Sub dlgParametricalPosition_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' When the dialog regains focus, the shape is reselected if nothing is selected or if the
        ' first selected item is a different object. Any exception is swallowed, so activation
        ' never fails because of the scene.
        If (m_objShape Is Nothing = False) Then
            Try
                ' The selection collection is 1-based, so Item(1) is the first selected item.
                If (m_objShape.page.SelectedItems(CType(1, EyeSelectedItemsTypes)).Count > 0) Then

                    Dim objSelected As Object = m_objShape.Page.SelectedItems(CType(1, EyeSelectedItemsTypes)).Item(1)
                    ' Is compares object references, not shape contents.
                    If (objSelected Is m_objShape = False) Then

                        Utils.SelectShapeInScene(m_objShape)

                    End If
                Else
                    Utils.SelectShapeInScene(m_objShape)
                End If
            Catch ex As Exception
                'Do Nothing
            End Try
        End If
    End Sub
#End Region

#Region " Pos_Parameter "

    Private Sub txtParPosX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosX.Validating

        ' The old message is cleared first, so a field that is now valid or empty loses its mark.
        ' An empty field skips the check and leaves the button state as it was.
        Me.ErrorProvider.SetError(Me.txtParPosX, "")

        If (Me.txtParPosX.Text.Trim <> "") Then

            ' An invalid expression disables Apply and OK. A valid one enables both again only
            ' when no other parameter field shows an error.
            If (verifyShapeExpressionPosition(m_objShape, Me.txtParPosX.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParPosX, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

    Private Sub txtParPosY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosY.Validating

        Me.ErrorProvider.SetError(Me.txtParPosY, "")

        If (Me.txtParPosY.Text.Trim <> "") Then

            If (verifyShapeExpressionPosition(m_objShape, Me.txtParPosY.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParPosY, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

    Private Sub txtParPosZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParPosZ.Validating

        Me.ErrorProvider.SetError(Me.txtParPosZ, "")

        ' Unlike the other fields, this test has no Trim, so text made only of spaces is still
        ' passed to the verifier.
        If (Me.txtParPosZ.Text <> "") Then

            If (verifyShapeExpressionPosition(m_objShape, Me.txtParPosZ.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParPosZ, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

#End Region

#Region " Rot_Parameter "

    Private Sub txtParRotX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotX.Validating

        Me.ErrorProvider.SetError(Me.txtParRotX, "")

        If (Me.txtParRotX.Text.Trim <> "") Then

            ' Rotation fields use the same verifyShapeExpressionPosition check as the position
            ' fields.
            If (verifyShapeExpressionPosition(m_objShape, Me.txtParRotX.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParRotX, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

    Private Sub txtParRotY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotY.Validating

        Me.ErrorProvider.SetError(Me.txtParRotY, "")

        If (Me.txtParRotY.Text.Trim <> "") Then

            If (verifyShapeExpressionPosition(m_objShape, Me.txtParRotY.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParRotY, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

    Private Sub txtParRotZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotZ.Validating

        Me.ErrorProvider.SetError(Me.txtParRotZ, "")

        If (Me.txtParRotZ.Text.Trim <> "") Then

            If (verifyShapeExpressionPosition(m_objShape, Me.txtParRotZ.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParRotZ, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

    Private Sub txtParRotAngle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParRotAngle.Validating

        Me.ErrorProvider.SetError(Me.txtParRotAngle, "")

        If (Me.txtParRotAngle.Text.Trim <> "") Then

            If (verifyShapeExpressionPosition(m_objShape, Me.txtParRotAngle.Text) = False) Then
                Me.ErrorProvider.SetError(Me.txtParRotAngle, "Expression not Valid !")
                Me.btnApply.Enabled = False
                Me.btnOk.Enabled = False
            Else
                Me.btnApply.Enabled = NoParameterErrors()
                Me.btnOk.Enabled = NoParameterErrors()
            End If
        End If
    End Sub

#End Region

#Region " Buttons "

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInfo.Click

        ' Opens a license information form for the license file in the application folder.
        Dim frmLic As New IPROMain.IPROLic()

        frmLic.showInformations(Utils.GetAppFolder & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)

        frmLic = Nothing
    End Sub

    ''' <summary>
    ''' Writes position and rotation without closing. The numeric fields are not refreshed
    ''' afterwards, so they keep the typed text rather than any value the expressions produce.
    ''' </summary>
    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click

        Me.SetPosition()
        Me.SetRotation()

    End Sub

    ''' <summary>
    ''' Same writes as Apply, in the same order, followed by closing the form.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Me.SetPosition()
        Me.SetRotation()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without writing, but changes already sent with Apply stay on the shape.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

#End Region

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Returns True only when none of the seven expression fields has an ErrorProvider message. For
    ''' example, if Pos X has just become valid but Rot Y is still marked, it returns False and
    ''' Apply and OK stay disabled.
    ''' </summary>
    Private Function NoParameterErrors() As Boolean
        For Each ctl As Control In New Control() {Me.txtParPosX, Me.txtParPosY, Me.txtParPosZ, Me.txtParRotX, Me.txtParRotY, Me.txtParRotZ, Me.txtParRotAngle}
            If (Me.ErrorProvider.GetError(ctl) <> "") Then Return False
        Next
        Return True
    End Function

#Region " Sets "

    Private Sub SetPosition()

        ' The first position-and-anchor component carries every variable this dialog edits: 1 to 3
        ' for position, and 4 to 7 for the rotation axis and angle in SetRotation.
        Dim objCompPosAnc As Object = m_objShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)

        If (Me.txtParPosX.Text.Trim <> "") Then

            ' For each coordinate the variable is unlocked and its expression cleared in both
            ' branches. A non-blank expression field then sets the new expression; a blank one
            ' drops any earlier expression and writes the typed number instead.
            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParPosX.Text

        Else

            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Expression = ""
            ' Commas become dots before Val, which always parses with a dot: "1,5" gives 1.5. Val
            ' stops at the first character it cannot read, so "12abc" gives 12 and an empty field
            ' gives 0.
            objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtPosX.Text.Replace(",", "."))

        End If

        If (Me.txtParPosY.Text.Trim <> "") Then

            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParPosY.Text

        Else
            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtPosY.Text.Replace(",", "."))

        End If

        If (Me.txtParPosZ.Text.Trim <> "") Then
            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParPosZ.Text

        Else

            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtPosZ.Text.Replace(",", "."))

        End If

        ' serve a mettere il lock
        objCompPosAnc.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockPosX.Checked
        ' The locks are set from the toggles only after all three coordinates have been written
        ' unlocked, and they are written every time, so an untouched toggle reapplies the state
        ' loaded in DisplayPosLocks.
        objCompPosAnc.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockPosY.Checked
        objCompPosAnc.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockPosZ.Checked

        ' The shape and then its page are updated, so the scene shows the new values right after
        ' Apply or OK.
        m_objShape.update()
        m_objShape.page.update()

    End Sub

    ''' <summary>
    ''' Same unlock, clear and write pattern as SetPosition, applied to variables 4 to 7 with their
    ''' four rotation fields and toggles. It does its own update, so Apply refreshes the scene
    ''' twice.
    ''' </summary>
    Private Sub SetRotation()

        Dim objCompPosAnc As Object = m_objShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)

        If (Me.txtParRotX.Text.Trim <> "") Then

            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParRotX.Text

        Else
            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Expression = ""
            ' Uses the same comma-to-dot Val conversion as the position values, so an empty
            ' rotation field writes 0.
            objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtRotX.Text.Replace(",", "."))

        End If

        If (Me.txtParRotY.Text.Trim <> "") Then

            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParRotY.Text

        Else
            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtRotY.Text.Replace(",", "."))

        End If

        If (Me.txtParRotZ.Text.Trim <> "") Then

            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParRotZ.Text

        Else
            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtRotZ.Text.Replace(",", "."))

        End If

        If (Me.txtParRotAngle.Text.Trim <> "") Then

            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Expression = Me.txtParRotAngle.Text

        Else
            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Lock = False
            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Expression = ""
            objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value = Val(Me.txtRotAngle.Text.Replace(",", "."))

        End If

        ' Rotation locks are restored from the toggles after all four values are written, as in
        ' SetPosition.
        objCompPosAnc.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockRotX.Checked
        objCompPosAnc.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockRotY.Checked
        objCompPosAnc.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockRotZ.Checked
        objCompPosAnc.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Lock = Me.ToggleLockRotAngle.Checked

        m_objShape.update()
        m_objShape.page.update()

    End Sub

#End Region

#Region " Get Pos "

    ''' <summary>
    ''' Values are rounded to the dialog precision, and any comma from the current culture is turned
    ''' into a dot. With precision 2, 12.3456 becomes 12.35 and shows as "12.35" even where the
    ''' culture prints "12,35"; SetPosition reverses this replace. Math.Round rounds halves to even,
    ''' so with precision 0, 2.5 shows as "2".
    ''' </summary>
    Private Sub DisplayPosition()

        Dim x, y, z As Double

        getShapePosition(Me.m_objShape, x, y, z)

        Me.txtPosX.Text = Math.Round(x, Me.m_iPrecision).ToString.Replace(",", ".")
        Me.txtPosY.Text = Math.Round(y, Me.m_iPrecision).ToString.Replace(",", ".")
        Me.txtPosZ.Text = Math.Round(z, Me.m_iPrecision).ToString.Replace(",", ".")

    End Sub

    Private Sub DisplayRotation()

        Dim x, y, z, w As Double

        ' The rotation comes back as three axis components x, y, z and an angle w, each rounded
        ' and formatted like the position values.
        Utils.getShapeRotation(Me.m_objShape, x, y, z, w)

        Me.txtRotX.Text = Math.Round(x, Me.m_iPrecision).ToString.Replace(",", ".")
        Me.txtRotY.Text = Math.Round(y, Me.m_iPrecision).ToString.Replace(",", ".")
        Me.txtRotZ.Text = Math.Round(z, Me.m_iPrecision).ToString.Replace(",", ".")
        Me.txtRotAngle.Text = Math.Round(w, Me.m_iPrecision).ToString.Replace(",", ".")

    End Sub

#End Region

#Region " Get Pos_Parameters "

    ''' <summary>
    ''' Expressions are shown as returned. A field left blank here makes SetPosition write the
    ''' numeric field instead of an expression.
    ''' </summary>
    Private Sub DisplayPosParameters()

        Dim strX As String = ""
        Dim strY As String = ""
        Dim strZ As String = ""

        getShapePositionExpression(m_objShape, strX, strY, strZ)

        Me.txtParPosX.Text = strX
        Me.txtParPosY.Text = strY
        Me.txtParPosZ.Text = strZ

    End Sub

    Private Sub DisplayRotParameters()

        Dim strX As String = ""
        Dim strY As String = ""
        Dim strZ As String = ""
        Dim strW As String = ""

        ' The four strings map in order to the rotation X, Y and Z fields and the angle field.
        getShapeRotationExpression(m_objShape, strX, strY, strZ, strW)

        Me.txtParRotX.Text = strX
        Me.txtParRotY.Text = strY
        Me.txtParRotZ.Text = strZ
        Me.txtParRotAngle.Text = strW

    End Sub

#End Region

#Region " Get Pos_Locks "

    ''' <summary>
    ''' These toggles set the lock state that SetPosition writes back, so they must reflect the
    ''' shape's current locks before any edit.
    ''' </summary>
    Private Sub DisplayPosLocks()

        Dim bLockPosX As Boolean
        Dim bLockPosY As Boolean
        Dim bLockPosZ As Boolean

        getShapePositionLocks(Me.m_objShape, bLockPosX, bLockPosY, bLockPosZ)

        Me.ToggleLockPosX.Checked = bLockPosX
        Me.ToggleLockPosY.Checked = bLockPosY
        Me.ToggleLockPosZ.Checked = bLockPosZ

    End Sub

    Private Sub DisplayRotLocks()

        Dim blockRotX As Boolean
        Dim bLockRotY As Boolean
        Dim bLockRotZ As Boolean
        Dim bLockRotAngle As Boolean

        ' The four flags fill the X, Y, Z and angle toggles that SetRotation writes back unchanged
        ' unless the user flips them.
        getShapeRotationLocks(Me.m_objShape, blockRotX, bLockRotY, bLockRotZ, bLockRotAngle)

        Me.ToggleLockRotX.Checked = blockRotX
        Me.ToggleLockRotY.Checked = bLockRotY
        Me.ToggleLockRotZ.Checked = bLockRotZ
        Me.ToggleLockRotAngle.Checked = bLockRotAngle

    End Sub

#End Region

#End Region

End Class
