' A wait window that plays filemove.avi from the application folder through the SysAnimate32
' wrapper fAni, with a status label. Load creates the animation while the form is hidden. AniPlay
' shows the form and starts playback, AniStop stops and hides it, and closing destroys the
' animation.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Friend Class frmWait
	Inherits System.Windows.Forms.Form
	Private Sub frmWait_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim sAniFilename As String
		
		Me.Hide()
		
		sAniFilename = My.Application.Info.DirectoryPath & "\filemove.avi"
		' The animation is sized to picAni's client area.
		fAni.Create(picAni.Handle.ToInt32, sAniFilename, picAni.ClientRectangle.Left, picAni.ClientRectangle.Top, picAni.ClientRectangle.Width, picAni.ClientRectangle.Height)
		
	End Sub
	
	Private Sub frmWait_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		fAni.pStop()
		fAni.Destroy()
		fAni = Nothing
	End Sub
	
	Public Sub AniPlay()
		' Play the Animation
		Me.Show()
		fAni.pPlay()
		' DoEvents lets the window paint before the caller continues its work.
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Public Sub AniStop()
		' Stop the Animation
		fAni.pStop()
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Appends "...", e.g. "Loading" becomes "Loading..."; txt is ByRef, so the caller's variable
	''' changes too.
	''' </summary>
	Public Sub Display(ByRef txt As String)
		If Len(txt) > 0 And Strings.Right(txt, 3) <> "..." Then
			txt = txt & "..."
		End If
		Me.lblTextDisplay.Text = txt
		System.Windows.Forms.Application.DoEvents()
	End Sub
    Public fAni As SysAnimate32 = New SysAnimate32
End Class
