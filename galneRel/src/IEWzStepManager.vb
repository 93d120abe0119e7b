''' <summary>
''' Callbacks the wizard host uses around navigation: it saves outgoing steps, finishes or cancels
''' the run, and shows help for a topic.
''' </summary>
Public Interface IEWzStepManager
    Sub Cancel()
    Function CanIFinish(ByRef CurrentStep As IEWzStep) As Boolean
    Sub Finish()
    Function NextStep(ByRef CurrentStep As IEWzStep) As IEWzStep
    Function PreDeActivate(ByRef CurrentStep As IEWzStep, ByRef blnForward As Boolean) As Boolean
    Sub SaveStep(ByRef pStep As IEWzStep)
    Sub ShowHelpTopic(ByRef Topic As String, ByRef TopicID As Integer)
    Sub ShowWizard()
End Interface
