' Supplies the text symbols for labels, census attributes and locks.
Imports ESRI.ArcGIS.Display

Public Interface ILabelRenderer
    Function GetLabelSymbol() As ITextSymbol
    Function GetCensusAttributeSymbol() As ITextSymbol
    Function GetLockSymbol() As ITextSymbol

End Interface
