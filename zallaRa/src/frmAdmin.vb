''' <summary>
''' The Districting Admin dialog: the command adds its labelled fields, then shows it with OK and Cancel.
''' </summary>
Friend Class frmAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is the top of the next row in client pixels. AddRow advances it, and ShowAdmin places
    ''' the buttons below it.
    ''' </summary>
    Private m_nTop As Integer = 12

    Public Sub New(ByVal sCaption As String)
        MyBase.New()
        Me.Text = sCaption
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

    Public Function AddRow(ByVal sLabel As String, ByVal ctl As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim lbl As New System.Windows.Forms.Label
        lbl.Text = sLabel
        ' The label sits 3 pixels lower than its control so its text lines up with the field.
        lbl.SetBounds(12, m_nTop + 3, 150, 17)
        ' List boxes ask for 100 pixels of height and other controls ask for 21.
        ctl.SetBounds(168, m_nTop, 260, If(TypeOf ctl Is System.Windows.Forms.ListBox, 100, 21))
        Me.Controls.Add(lbl)
        Me.Controls.Add(ctl)
        ' The next row starts 8 pixels below the height the control actually took. For example, a
        ' 21-pixel combo at 12 moves the next row to 41.
        m_nTop = m_nTop + ctl.Height + 8
        Return ctl
    End Function

    ''' <summary>
    ''' Call this only after the last AddRow, since the buttons and the client height are placed
    ''' from m_nTop.
    ''' </summary>
    Public Function ShowAdmin() As Boolean
        Dim cmdOK As New System.Windows.Forms.Button
        Dim cmdCancel As New System.Windows.Forms.Button
        cmdOK.Text = "&OK"
        cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        cmdOK.SetBounds(282, m_nTop + 4, 70, 25)
        cmdCancel.Text = "&Cancel"
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.SetBounds(358, m_nTop + 4, 70, 25)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        ' The extra 40 pixels cover the 4-pixel gap, the 25-pixel buttons and a bottom margin.
        Me.ClientSize = New System.Drawing.Size(440, m_nTop + 40)
        ' This is True only when OK closed the dialog. Cancel, Esc or the close box give False.
        Return Me.ShowDialog() = System.Windows.Forms.DialogResult.OK
    End Function

End Class
