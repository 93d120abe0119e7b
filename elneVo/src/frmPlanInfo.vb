' A form that only runs InitializeComponent when created.
Option Explicit On

Friend Class frmPlanInfo
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
