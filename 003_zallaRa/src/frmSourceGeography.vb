Partial Friend Class frmSourceGeography
    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent below assigns it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
End Class
