''' <summary>
''' The values are fixed at 0, 1 and 2; keep them if they are stored or compared as integers.
''' </summary>
Public Enum esriDxEditState As Integer
    esriDxStateNotEditing = 0
    esriDxStateEditing = 1
    esriDxStateUnknown = 2
End Enum

''' <summary>
''' The SYMBOLOGY_* codes as an enum, for the symbology form.
''' </summary>
Public Enum esriDxRendererType As Integer
    DX_SOLIDFILL = 0
    DX_DROPLINES = 1
    DX_SINGLECOLORLINES = 2
End Enum

''' <summary>
''' Integer symbology codes; IDxProperties and IPlanRenderer each carry an Integer SymbologyType.
''' </summary>
Module modEnums
    Public Const SYMBOLOGY_SOLIDFILL As Integer = 0
    Public Const SYMBOLOGY_DROPLINE As Integer = 1
    Public Const SYMBOLOGY_SINGLECOLOR As Integer = 2
    Public Const SYMBOLOGY_THEMATIC As Integer = 3
End Module
