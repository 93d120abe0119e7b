' Contract for undo and redo over district collections within an edit session: StartEditing,
' AddEdit with new and old districts, SaveEdits with a save flag, then CleanUpEditing.
Imports esriDistGenPlan
Public Interface IDxEdit
    ' Method '
    Sub Undo()
    Sub Redo()
    Sub AddEdit(ByRef pNewDistricts As IDxDistricts, ByRef pOldDistricts As IDxDistricts)
    Sub AbortEdit()

    ' Properites '
    ReadOnly Property HasUndo() As Boolean
    ReadOnly Property HasRedo() As Boolean
    Property EnableUndoRedo() As Boolean
    Property EditState() As esriDxEditState
    Property HasEdits() As Boolean

    Sub StartEditing()
    Sub SaveEdits(ByVal bSave As Boolean)
    Sub CleanUpEditing()

End Interface
