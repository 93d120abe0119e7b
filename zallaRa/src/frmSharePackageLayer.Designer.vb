<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSharePackageLayer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LocalRadioButton = New System.Windows.Forms.RadioButton()
        Me.LocalTextBox = New System.Windows.Forms.TextBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UsernameTB = New System.Windows.Forms.TextBox()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.SubmitButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.AGOnlineRB = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'LocalRadioButton
        '
        Me.LocalRadioButton.AutoSize = True
        Me.LocalRadioButton.Location = New System.Drawing.Point(19, 14)
        Me.LocalRadioButton.Name = "LocalRadioButton"
        Me.LocalRadioButton.Size = New System.Drawing.Size(161, 17)
        Me.LocalRadioButton.TabIndex = 0
        Me.LocalRadioButton.TabStop = True
        Me.LocalRadioButton.Text = "Save Layer Package Locally"
        Me.LocalRadioButton.UseVisualStyleBackColor = True
        '
        'LocalTextBox
        '
        Me.LocalTextBox.Location = New System.Drawing.Point(37, 51)
        Me.LocalTextBox.Name = "LocalTextBox"
        Me.LocalTextBox.Size = New System.Drawing.Size(261, 20)
        Me.LocalTextBox.TabIndex = 2
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Location = New System.Drawing.Point(36, 132)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(58, 13)
        Me.UsernameLabel.TabIndex = 3
        Me.UsernameLabel.Text = "Username:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(36, 201)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password:"
        '
        'UsernameTB
        '
        Me.UsernameTB.Location = New System.Drawing.Point(39, 163)
        Me.UsernameTB.Name = "UsernameTB"
        Me.UsernameTB.Size = New System.Drawing.Size(218, 20)
        Me.UsernameTB.TabIndex = 5
        '
        'passwordTB
        '
        Me.passwordTB.Location = New System.Drawing.Point(37, 230)
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.Size = New System.Drawing.Size(216, 20)
        Me.passwordTB.TabIndex = 6
        Me.passwordTB.UseSystemPasswordChar = True
        '
        'SubmitButton
        '
        Me.SubmitButton.Location = New System.Drawing.Point(64, 277)
        Me.SubmitButton.Name = "SubmitButton"
        Me.SubmitButton.Size = New System.Drawing.Size(75, 23)
        Me.SubmitButton.TabIndex = 7
        Me.SubmitButton.Text = "Submit"
        Me.SubmitButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(155, 277)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Image = My.Resources.Resources.bmp1021
        Me.BrowseButton.Location = New System.Drawing.Point(304, 49)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(24, 23)
        Me.BrowseButton.TabIndex = 9
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'AGOnlineRB
        '
        Me.AGOnlineRB.AutoSize = True
        Me.AGOnlineRB.Location = New System.Drawing.Point(19, 95)
        Me.AGOnlineRB.Name = "AGOnlineRB"
        Me.AGOnlineRB.Size = New System.Drawing.Size(216, 17)
        Me.AGOnlineRB.TabIndex = 10
        Me.AGOnlineRB.TabStop = True
        Me.AGOnlineRB.Text = "Publish Layer Package to ArcGIS Online"
        Me.AGOnlineRB.UseVisualStyleBackColor = True
        '
        'frmSharePackageLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 330)
        Me.Controls.Add(Me.AGOnlineRB)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SubmitButton)
        Me.Controls.Add(Me.passwordTB)
        Me.Controls.Add(Me.UsernameTB)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.LocalTextBox)
        Me.Controls.Add(Me.LocalRadioButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSharePackageLayer"
        Me.ShowIcon = False
        Me.Text = "Share Layer Package"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LocalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LocalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameTB As System.Windows.Forms.TextBox
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents SubmitButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AGOnlineRB As System.Windows.Forms.RadioButton
End Class
