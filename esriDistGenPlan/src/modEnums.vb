''' <summary>
''' Symbology codes as the plan stores them in SymbologyType; the same numbers as pelvaVan's SYMBOLOGY_* constants.
''' </summary>
Public Enum esriDxRendererType As Integer
    DX_SOLIDFILL = 0
    DX_DROPLINES = 1
    DX_SINGLECOLORLINES = 2
End Enum

''' <summary>
''' Where the property page finds a district colour: in the fill of a solid fill with its outline
''' (SymbologyType 0), else in the outline; JustFillOColors is the single-colour fill (2).
''' </summary>
Public Enum DrawType As Integer
    FillWithDropLine = 0
    JustFillOColors = 2
End Enum

''' <summary>
''' Census summary levels of the plan geography (sum_level 1 to 4; 1 is county).
''' </summary>
Public Enum esriGeographyLevel As Integer
    esriTractLevel = 2
    esriBlockGroupLevel = 3
    esriBlockLevel = 4
End Enum
