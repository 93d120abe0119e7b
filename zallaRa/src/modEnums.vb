''' <summary>
''' Symbology type codes compared with the plan's SymbologyType when district renderers are built.
''' </summary>
Module modEnums

  Public Const SYMBOLOGY_SOLIDFILL As Integer = 0
  Public Const SYMBOLOGY_DROPLINE As Integer = 1
  Public Const SYMBOLOGY_SINGLECOLOR As Integer = 2


End Module
