''' <summary>
''' Wraps an open and a save file dialog to ask for plan export and import file paths, starting in
''' LocalData under g_AppHome. The two export functions preset the suggested name on both dialogs,
''' show only the save dialog, and copy its choice into the open dialog so both stay in step. The
''' first offers four formats, the second only delimited text. The import function shows the open
''' dialog and copies back to the save dialog; it sets no InitialDirectory or FileName, so it reuses
''' those left by earlier calls. Every function returns "" on cancel or error.
''' </summary>
Friend Class frmPlanExport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cancel returns an empty string, which callers can treat as no file chosen.
    ''' </summary>
    Public Function GetPlanExportFile(ByRef plan_name As String) As String
        On Error GoTo getPlanExportFileError

        Me.cmdDialogOpen.FileName = plan_name
        Me.cmdDialogSave.FileName = plan_name
        Me.cmdDialogOpen.InitialDirectory = g_AppHome + "\LocalData"
        Me.cmdDialogSave.InitialDirectory = g_AppHome + "\LocalData"
        Me.cmdDialogOpen.Filter = "2000 Export (*.dxx)|*.dxx|Delimited Text (*.txt)|*.txt|dBase (*.dbf)|*.dbf|1990 Export (*.exp)|*.exp"
        Me.cmdDialogSave.Filter = "2000 Export (*.dxx)|*.dxx|Delimited Text (*.txt)|*.txt|dBase (*.dbf)|*.dbf|1990 Export (*.exp)|*.exp"
        Me.cmdDialogOpen.DefaultExt = "2000 Export (*.dxx)|*.dxx"
        Me.cmdDialogSave.DefaultExt = "2000 Export (*.dxx)|*.dxx"
        If Me.cmdDialogSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return ""
        End If

        Me.cmdDialogOpen.FileName = Me.cmdDialogSave.FileName
        Return Me.cmdDialogOpen.FileName
getPlanExportFileError:
        Return ""

    End Function

    Public Function GetPlanExportFileGen(ByRef plan_name As String) As String
        Try
            Me.cmdDialogOpen.FileName = plan_name
            Me.cmdDialogSave.FileName = plan_name
            Me.cmdDialogOpen.InitialDirectory = g_AppHome + "\LocalData"
            Me.cmdDialogSave.InitialDirectory = g_AppHome + "\LocalData"
            Me.cmdDialogOpen.Filter = "Delimited Text (*.txt)|*.txt"
            Me.cmdDialogSave.Filter = "Delimited Text (*.txt)|*.txt"
            Me.cmdDialogOpen.DefaultExt = "Delimited Text (*.txt)|*.txt"
            Me.cmdDialogSave.DefaultExt = "Delimited Text (*.txt)|*.txt"

            If Me.cmdDialogSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Me.cmdDialogOpen.FileName = ""
            Else
                Me.cmdDialogOpen.FileName = Me.cmdDialogSave.FileName
            End If

            Return Me.cmdDialogOpen.FileName
        Catch ex As Exception
            Return ""
        End Try


    End Function

    Public Function GetPlanImportFileGen() As String
        On Error GoTo getPlanImportFileError

        Me.cmdDialogOpen.Filter = "Delimited Text (*.txt)|*.txt"
        Me.cmdDialogSave.Filter = "Delimited Text (*.txt)|*.txt"
        Me.cmdDialogOpen.DefaultExt = "Delimited Text (*.txt)|*.txt"
        Me.cmdDialogSave.DefaultExt = "Delimited Text (*.txt)|*.txt"
        If Me.cmdDialogOpen.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return ""
        End If
        Me.cmdDialogSave.FileName = Me.cmdDialogOpen.FileName

        Return Me.cmdDialogOpen.FileName
getPlanImportFileError:
        Return ""

    End Function
End Class
