''' <summary>
''' A dialog for editing districting plan properties: the caller assigns PlanProperties, then shows
''' the form, and afterwards reads GetOk. Load copies each property into its option buttons and the
''' wizard check box, and OK writes them back through SetProperties before hiding the form. The
''' undo/redo value read at load is kept so that SetProperties writes EnableUndoRedo only when the
''' user changed it. Choosing automatic assignment forces statistics preview on and locks both
''' preview options.
''' </summary>
Friend Class frmProperties
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only after OK has applied the settings; Cancel and closing the window set it back to
    ''' False.
    ''' </summary>
    Private m_bOk As Boolean

    ''' <summary>
    ''' Undo/redo state seen at Load, used by SetProperties to detect a change.
    ''' </summary>
    Private m_bInitialUndoRedo As Boolean

	'Districting properties
    Private m_pDxProperties As pelvaVan.IDxProperties

    Public Function GetOk() As Boolean
        '**
        '* Purpose:
        '*   Returns the ok flag.
        '**
        GetOk = m_bOk
    End Function

    ''' <summary>
    ''' Must be set before the form loads, because Load reads m_pDxProperties without a Nothing
    ''' check.
    ''' </summary>
    Public WriteOnly Property PlanProperties() As pelvaVan.IDxProperties
        Set(ByVal NewValue As pelvaVan.IDxProperties)
            '**
            '* Purpose:
            '*   Sets the districting properties.
            '* Inputs:
            '*   NewValue:
            '*     The districting properties object.
            '**
            m_pDxProperties = NewValue
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        '**
        '* Purpose:
        '*   Cancel the form.
        '**
        m_bOk = False
        ' Hiding rather than closing keeps the instance alive, so the caller can still read GetOk.
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOk.Click
        '**
        '* Purpose:
        '*   Set properties.
        '**
        SetProperties()
        ' Set only after SetProperties returns, so a True flag means the properties were written.
        m_bOk = True
        Me.Hide()
    End Sub

    Private Sub Form_Initialize_Renamed()
        '**
        '* Purpose:
        '*   Form initialize.
        '**
        m_bOk = False
    End Sub

    Private Sub frmProperties_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        '**
        '* Purpose:
        '*   Intializes the form.
        '**
        Dim pDxEdit As pelvaVan.IDxEdit

        'Update District Assignment Controls
        If m_pDxProperties.AutoAssign Then
            ' Checking an assignment option raises its CheckedChanged handler, which runs
            ' StatusControls and can lock the commit options before the next block sets them.
            optAssignTrue.Checked = True
        Else
            optAssignFalse.Checked = True
        End If

        'Update Statistics Commit Controls
        If m_pDxProperties.AutoPreview Then
            optCommitTrue.Checked = True
        Else
            optCommitFalse.Checked = True
        End If

        'Update Undo/Redo Commit Control and set flag
        pDxEdit = CType(m_pDxProperties, pelvaVan.IDxEdit)
        If pDxEdit.EnableUndoRedo Then
            optEnableUndoRedo.Checked = True
            m_bInitialUndoRedo = True
        Else
            optDisableUndoRedo.Checked = True
            m_bInitialUndoRedo = False
        End If

        'Update Wizard
        If m_pDxProperties.UseWizard Then
            chckUseWisard.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chckUseWisard.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        pDxEdit = Nothing
    End Sub

    Private Sub SetProperties()
        '**
        '* Purpose:
        '*   Set the Districting preferences.
        '**
        Dim pDxEdit As pelvaVan.IDxEdit

        'Update District Assignment Controls
        If optAssignTrue.Checked Then
            m_pDxProperties.AutoAssign = True
        Else
            m_pDxProperties.AutoAssign = False
        End If

        'Update Statistics Commit Controls
        If optCommitTrue.Checked Then
            m_pDxProperties.AutoPreview = True
        Else
            m_pDxProperties.AutoPreview = False
        End If

        'Set Undo/Redo property
        pDxEdit = CType(m_pDxProperties, pelvaVan.IDxEdit)
        ' Writes only on a change: loaded False and now checked assigns True; loaded True and
        ' still checked assigns nothing.
        If optEnableUndoRedo.Checked And Not m_bInitialUndoRedo Then
            pDxEdit.EnableUndoRedo = True
        ElseIf (Not optEnableUndoRedo.Checked) And m_bInitialUndoRedo Then
            pDxEdit.EnableUndoRedo = False
        End If

        'Update Wizard
        If chckUseWisard.CheckState = System.Windows.Forms.CheckState.Checked Then
            m_pDxProperties.UseWizard = True
        Else
            m_pDxProperties.UseWizard = False
        End If

        pDxEdit = Nothing
    End Sub

    Private Sub frmProperties_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
        '**
        '* Purpose:
        '*   The form is closing.
        '**
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        m_bOk = False
        Me.Hide()
        ' Restores the Cancel value read on entry, so the close still goes ahead after the form is
        ' hidden and m_bOk is False.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmProperties_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Drops the reference to the properties object once the form has closed.
        m_pDxProperties = Nothing

    End Sub

    Private Sub optAssignFalse_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optAssignFalse.CheckedChanged
        ' Both option buttons raise CheckedChanged when the selection moves, so only the newly
        ' checked one calls StatusControls; Checked is read late-bound from Object.
        If eventSender.Checked Then
            StatusControls()
        End If
    End Sub

    Private Sub optAssignTrue_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optAssignTrue.CheckedChanged
        If eventSender.Checked Then
            StatusControls()
        End If
    End Sub

    ''' <summary>
    ''' With auto-assign on, preview is forced to True and both commit options are disabled;
    ''' otherwise they are re-enabled with their selection left as it is.
    ''' </summary>
    Private Sub StatusControls()
        If optAssignTrue.Checked Then
            optCommitTrue.Checked = True
            optCommitTrue.Enabled = False
            optCommitFalse.Enabled = False
        Else
            optCommitTrue.Enabled = True
            optCommitFalse.Enabled = True
        End If
    End Sub
End Class
