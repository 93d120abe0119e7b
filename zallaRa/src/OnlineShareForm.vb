' Shows a dialog that publishes a layer package online with the user's credentials by running the
' SharePackage geoprocessing tool. The package name comes in through the constructor. The submit
' handler checks both credential boxes before validating and executing the tool.
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor


Public Class OnlineShareForm
    Dim m_layerPackageName As String
    Private Sub SubmitButton_Click(sender As Object, e As EventArgs) Handles SubmitButton.Click
        Dim shareTool = New SharePackage
        shareTool.in_package = m_layerPackageName
        ' Comparing Text to Nothing with = is also True for an empty string, so a blank box stops
        ' submission.
        If Me.UserNameTextBox.Text = Nothing Then
            MessageBox.Show("Please fill out the username")
            Exit Sub
        End If
        If Me.PasswordTextBox.Text = Nothing Then
            MessageBox.Show("Please fill out the password")
            Exit Sub
        End If
        shareTool.username = Me.UserNameTextBox.Text
        shareTool.password = Me.PasswordTextBox.Text
        Dim gp = New Geoprocessor
        gp.ResetEnvironments()
        gp.OverwriteOutput = True
        Dim results As IGPMessages
        Try
            results = gp.Validate(shareTool, True)
            ' If execution throws, the catch shows a generic message and the form stays visible so
            ' the user can try again.
            gp.Execute(shareTool, Nothing)
            Me.Hide()
            MessageBox.Show("Layer Package has been published online successfully.")
        Catch ex As Exception
            MessageBox.Show("Share Package Error!")
        End Try
    End Sub
    Public Sub New(ByVal name As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_layerPackageName = name
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Hides rather than closes, so the same instance can be shown again.
        Me.Hide()
    End Sub
End Class
