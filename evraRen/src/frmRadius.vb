Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmRadius
	Inherits System.Windows.Forms.Form
    Private m_dRadius As Double

    Public Sub SetRadius(ByVal dRadius As Double)
        ' Shows four decimals with no leading zero below one, so 0.5 becomes ".5000".
        Me.txtRadius.Text = VB6.Format(dRadius, "#.0000")
    End Sub

    Private Sub txtRadius_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRadius.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Enter Then
            ' CDbl uses the current culture. Empty or non-numeric text is not taken, and the
            ' radius stays as it was.
            If IsNumeric(Me.txtRadius.Text) Then m_dRadius = CDbl(Me.txtRadius.Text)
        End If
    End Sub
End Class
