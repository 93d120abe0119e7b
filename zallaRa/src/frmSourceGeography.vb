Partial Friend Class frmSourceGeography
    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent below assigns it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ' The plan workspaces of PLAN_HOME and the two source kinds.
    Private Sub frmSourceGeography_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Combo2.Items.AddRange(esriDistGenPF.AdminData.PlanWorkspaces())
        If Combo2.Items.Count > 0 Then Combo2.SelectedIndex = 0
        Combo3.Items.AddRange(New String() {"Shapefile", "Personal geodatabase featureclass"})
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        Dim dlg As New System.Windows.Forms.OpenFileDialog
        dlg.Filter = "Shapefiles (*.shp)|*.shp"
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Text1.Text = dlg.FileName
            Combo3.Text = "Shapefile"
            Text1_Leave(sender, e)
        End If
    End Sub

    ' The key field is picked from the fields of the source named in Text1.
    Private Sub Text1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Leave
        Combo1.Items.Clear()
        Try
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = esriDistGenPF.AdminData.OpenSource(Text1.Text).Fields
            For i As Integer = 0 To pFields.FieldCount - 1
                Combo1.Items.Add(pFields.Field(i).Name)
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
