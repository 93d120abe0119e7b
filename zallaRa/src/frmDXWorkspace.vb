''' <summary>
''' Declares a Windows form type that inherits directly from Form.
''' </summary>
Friend Class frmDXWorkspace
	Inherits System.Windows.Forms.Form
End Class
