' Shows an about box whose label combines a version and a build number read from the local machine
' registry at load time, substituting fixed defaults when either read fails.
Imports stdole
Friend Class frmAbout
    Inherits System.Windows.Forms.Form
    Private m_vVersion As Object
    Private m_vBuildNo As Object

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Hide()
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' A False result means a warning box has already been shown, and both fields are then
        ' overwritten, even one that was read.
        If Not SetVersionAndBuildNo() Then
            m_vVersion = "10.5"
            m_vBuildNo = "0001"
        End If

        lblVersionBuild.Text = "Districting for ArcGIS " & m_vVersion & "  (Build " & m_vBuildNo & ")"

    End Sub
    Private Function SetVersionAndBuildNo() As Boolean

        Dim objreg As RegistryObject
        objreg = New RegistryObject
        Me.m_vVersion = objreg.RegRead(Microsoft.Win32.Registry.LocalMachine, "Software\Districting For ArcGIS", "ProductVersion", Nothing)
        Me.m_vBuildNo = objreg.RegRead(Microsoft.Win32.Registry.LocalMachine, "Software\Districting For ArcGIS", "BuildNo", Nothing)
        ' Or checks both values, so either one missing counts as failure.
        If IsNothing(Me.m_vVersion) Or IsNothing(Me.m_vBuildNo) Then
            MsgBox(objreg.LastRegError, MsgBoxStyle.Exclamation, "RegRead Error")
            SetVersionAndBuildNo = False
        Else
            SetVersionAndBuildNo = True
        End If
        objreg = Nothing
    End Function
End Class
