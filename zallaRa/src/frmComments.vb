' Lets the user enter comments and records whether the dialog was cancelled. Load clears the flag,
' OK clears it and Cancel sets it, and both buttons only hide the form so the caller can still
' read Cancelled. Any close sets the flag to true, so Cancelled should be read before the form is
' closed.
Option Strict Off
Option Explicit On

Friend Class frmComments
	Inherits System.Windows.Forms.Form

	Private m_bCancelled As Boolean
	'************************************************************************
	' ModuleName:	frmComments.frm
	'
	' Description:  This form allows the user to enter comments that apply to 
	'               all of the output maps.
	'************************************************************************

	Public ReadOnly Property Cancelled() As Object
		Get
            Cancelled = m_bCancelled
		End Get
	End Property

	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		m_bCancelled = True

		
        ' Hiding instead of closing keeps the form and its flag alive for the caller.
        Me.Visible = False
		
	End Sub
	
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		m_bCancelled = False
		
		
		
        Me.Visible = False
		
	End Sub
	
	
    Private Sub frmComments_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		m_bCancelled = False
		
	End Sub
	
	
    Private Sub frmComments_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		
		m_bCancelled = True
		
		' Cancel is written back unchanged, so closing is never blocked.
		eventArgs.Cancel = Cancel
	End Sub
End Class
