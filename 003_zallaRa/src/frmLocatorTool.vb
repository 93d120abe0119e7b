''' <summary>
''' Locator tool dialog that Locate shows modally.
''' </summary>
Friend Class frmLocatorTool
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		Me.Text = "Locator Tool"
	End Sub
End Class
