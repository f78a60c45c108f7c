Imports System.ComponentModel
Public Class dlgShapeAlongWire

    ''' <summary>
    ''' Must be assigned through PlaceShapeTool before the form loads, because Load queries it.
    ''' </summary>
    Private m_cPlaceShapeAlongWire As GARSAVIKPlaceShapeAlongWire
    Private m_bDataChanged As Boolean

    Private m_dRotOnX As Double
    Private m_dRotOnZ As Double

    Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    '---------------------------------------------------------------------------------------
    ' Proprietà 'PlaceShapeTool' [set]
    '---------------------------------------------------------------------------------------
    Public WriteOnly Property PlaceShapeTool() As GARSAVIKPlaceShapeAlongWire

        Set(value As GARSAVIKPlaceShapeAlongWire)
            m_cPlaceShapeAlongWire = value
        End Set

    End Property

    ''' <summary>
    ''' The flag starts set so the first Apply or OK always computes a placement.
    ''' </summary>
    Private Sub dlgShapeAlongWire_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Forza il nuovo calcolo
        m_bDataChanged = True

        ' Posiziona la dialog sulle ultime coordinate 
        Me.Top = Val(GetSetting("WellaDexXT-ShapeAlongWire", "Dialog", "Top", Me.Top))
        ' The last saved position is used if present; otherwise the designer position stays.
        Me.Left = Val(GetSetting("WellaDexXT-ShapeAlongWire", "Dialog", "Left", Me.Left))

        ' Il check ASSEMBLY disponibile se non è stata selezionata una elemento IntelliShape
        If m_cPlaceShapeAlongWire.IsElementAnIntelliShape() Then
            ToggleAssembly.Enabled = False
        End If

        ' Rotations start from zero each time the dialog opens.
        m_dRotOnX = 0
        m_dRotOnZ = 0

    End Sub

    Private Sub dlgShapeAlongWire_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Salva le coordinate della dialog
        SaveSetting("WellaDexXT-ShapeAlongWire", "Dialog", "Top", Me.Top)
        ' Runs on every close, including Cancel, OK and the window's close box.
        SaveSetting("WellaDexXT-ShapeAlongWire", "Dialog", "Left", Me.Left)

        ' A count left invalid does not hold the dialog open.
        e.Cancel = False
        ' The window's close box, which neither OK nor Cancel marks, cancels as Cancel does.
        If Me.DialogResult = DialogResult.None Then m_cPlaceShapeAlongWire.RemovePlacedElements(True)

    End Sub

    Private Sub ToggleDistribution_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleDistribution.CheckedChanged

        ' Abilità/disabilità campo di input DISTANCE
        txtDistance.Enabled = Not ToggleDistribution.Checked

        ' Forza il nuovo calcolo
        m_bDataChanged = True

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Annulla il comando e rimuove gli eventuali elementi piazzati
        m_cPlaceShapeAlongWire.RemovePlacedElements(True)

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Chiusura della dialog
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Recomputes only when an input changed since the last preview, then clears the flag.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Ricalcola il piazzamento degli elementi
        If (m_bDataChanged) Then
            ElaboratePlacement()
            m_bDataChanged = False
        End If

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Confirms the last computed placement, recomputing first only if inputs changed.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Ricalcola il piazzamento degli elementi
        If (m_bDataChanged) Then
            ElaboratePlacement()
        End If

        ' Conferma piazzamento; without a count nothing was placed, and confirming would remove an
        ' IntelliShape's source.
        If Val(txtNumber.Text) > 0 Then m_cPlaceShapeAlongWire.ConfirmPlacement(ToggleAssembly.Checked, ToggleLinkElms.Checked)

        'Cambio del puntatore del mouse
        Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Chiusura della dialog
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Val reads only a leading number with a period as decimal mark, so a comma is swapped first:
    ''' "12,5" becomes 12.5. Text that is not a number gives 0, and a number of 0 or less leaves the
    ''' current placement untouched.
    ''' </summary>
    Private Sub ElaboratePlacement()

        ' Recupera il numero di elementi da piazzare
        Dim iNumber As Integer = Val(txtNumber.Text)

        ' DISTANCE (in mm)
        Dim dDistance As Double = Val(txtDistance.Text.Replace(",", "."))

        ' Verifica il numero
        If (iNumber > 0) Then
            ' Esegue piazzamento
            m_cPlaceShapeAlongWire.PlaceElementAlongWire(iNumber, dDistance, ToggleDistribution.Checked, ToggleTangent.Checked, m_dRotOnX, m_dRotOnZ)
        End If

    End Sub

    Private Sub txtNumber_TextChanged(sender As Object, e As EventArgs) Handles txtNumber.TextChanged

        ' Forza il nuovo calcolo
        m_bDataChanged = True

    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the box until the count is a positive number; Cancel and the
    ''' window's close box still close the dialog.
    ''' </summary>
    Private Sub txtNumber_Validating(sender As Object, e As CancelEventArgs) Handles txtNumber.Validating

        ' Verifica il numero
        If (Val(txtNumber.Text) <= 0) Then
            e.Cancel = True
        End If

    End Sub

    Private Sub txtDistance_TextChanged(sender As Object, e As EventArgs) Handles txtDistance.TextChanged

        ' Forza il nuovo calcolo
        m_bDataChanged = True

    End Sub

    ''' <summary>
    ''' The link option is read only when the placement is confirmed.
    ''' </summary>
    Private Sub ToggleLinkElms_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleLinkElms.CheckedChanged

        ' Forza il nuovo calcolo
        m_bDataChanged = True

    End Sub

    Private Sub ToggleTangent_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTangent.CheckedChanged

        ' Forza il nuovo calcolo
        m_bDataChanged = True

        ' Se la tangenza non è selezionata disabilita la rotazione sugl assi
        btnRotateX.Enabled = ToggleTangent.Checked
        btnRotateZ.Enabled = ToggleTangent.Checked

    End Sub

    ''' <summary>
    ''' Steps through 0, 90, 180 and 270 degrees and previews at once. The flag stays set, so the
    ''' next Apply or OK computes again.
    ''' </summary>
    Private Sub btnRotate_Click(sender As Object, e As EventArgs) Handles btnRotateX.Click

        ' Forza il nuovo calcolo
        m_bDataChanged = True

        ' Somma di 90 gradi ad attuale angolo di rotazione rispetto all'asse X
        m_dRotOnX += 90

        ' Ciclo da 0° a 360°
        If (m_dRotOnX >= 360) Then
            m_dRotOnX = 0
        End If

        ' Elabora il piazzamento
        ElaboratePlacement()

    End Sub

    Private Sub btnRotateZ_Click(sender As Object, e As EventArgs) Handles btnRotateZ.Click

        ' Forza il nuovo calcolo
        m_bDataChanged = True

        ' Somma di 90 gradi ad attuale angolo di rotazione rispetto all'asse Z
        m_dRotOnZ += 90

        ' Ciclo da 0° a 360°
        If (m_dRotOnZ >= 360) Then
            m_dRotOnZ = 0
        End If

        ' Elabora il piazzamento
        ElaboratePlacement()

    End Sub

End Class
