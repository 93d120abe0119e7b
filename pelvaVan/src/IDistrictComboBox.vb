''' <summary>
''' Contract with one parameterless Update method for implementing classes.
''' </summary>
Public Interface IDistrictComboBox
    Sub Update()
End Interface
