''' <summary>
''' Contract for one page of a wizard. The host activates and deactivates it in either direction and
''' places its Control on the form. The step reports whether it can finish and which step follows.
''' </summary>
Public Interface IEWzStep
    Sub Activate(ByRef blnForward As Boolean, ByRef pWizManager As IEWzStepManager) 'public
    Function DeActivate(ByRef blnForward As Boolean) As Boolean        'public
    ReadOnly Property CanFinish() As Boolean    'public read
    ReadOnly Property NextStep() As IEWzStep     'public read
    ReadOnly Property hWnd() As Int32           'public read
    ReadOnly Property Control() As System.Windows.Forms.Control
    ReadOnly Property ParenthWnd() As Int32      'public read
    Sub ShowHelp() 'public
    Sub Resize(ByRef dWidth As Double, ByRef dHeight As Double)
End Interface
