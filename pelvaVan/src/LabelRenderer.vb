' Supplies text symbols by delegating to a new PlanSymbology object on each call, keeping no state
' between calls. Each of the three ILabelRenderer members asks that object for one symbol (census
' attribute, label or lock) and returns it unchanged. Only GetLabelSymbol traps errors; the other
' two let failures reach the caller.
Option Strict Off
Option Explicit On
Imports esriDistGenPlan.PlanSymbology
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports elneVo
Imports ESRI.ArcGIS.ArcMapUI

<System.Runtime.InteropServices.ProgId("LabelRenderer_NET.LabelRenderer")> _
Public Class LabelRenderer
    Implements ILabelRenderer

    Private Function ILabelRenderer_GetCensusAttributeSymbol() As ESRI.ArcGIS.Display.ITextSymbol Implements ILabelRenderer.GetCensusAttributeSymbol

        ' Retrieves a text symbol  
        Dim pPlanSym As New PlanSymbology
        Dim pTextSym As ITextSymbol

        pTextSym = pPlanSym.GetCensusAttributeLabelSymbol

        ILabelRenderer_GetCensusAttributeSymbol = pTextSym
        ' Clearing the locals drops only these references; the symbol passed back through the
        ' function result is still returned.
        pPlanSym = Nothing
        pTextSym = Nothing
    End Function

    Public Function GetLabelSymbol() As ESRI.ArcGIS.Display.ITextSymbol Implements ILabelRenderer.GetLabelSymbol

        ' Retrieves a text symbol  
        On Error GoTo ErrHandler

        Dim pPlanSym As New PlanSymbology
        Dim pTextSym As ITextSymbol

        pTextSym = pPlanSym.GetLabelSymbol

        GetLabelSymbol = pTextSym

        Exit Function
' The result is never assigned on this path, so after the message box the caller receives Nothing.
ErrHandler:
        MsgBox("Error in ILabelRenderer_GetLabelSymbol. Error number: " & Err.Number & ". Description: " & Err.Description)

    End Function
    Private Function ILabelRenderer_GetLockSymbol() As ESRI.ArcGIS.Display.ITextSymbol Implements ILabelRenderer.GetLockSymbol

        ' Retrieves a text symbol  
        Dim pPlanSym As New PlanSymbology
        Dim pTextSym As ITextSymbol

        pTextSym = pPlanSym.GetLockSymbol

        ILabelRenderer_GetLockSymbol = pTextSym
        pPlanSym = Nothing
        pTextSym = Nothing
    End Function

End Class
