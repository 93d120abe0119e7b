' Removes a plan-comparison graphic from a map by scanning the map's graphics container for an
' element named PlanCompare.
Imports pelvaVan
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI

Friend Class PlanComparisonUtility

    ''' <summary>
    ''' Only the first matching element is deleted before the scan exits, so any later element with
    ''' the same name stays. An empty container ends the loop at once.
    ''' </summary>
    Public Sub ClearComparison(ByRef pMap As IMap)

        Dim pGraphicsContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pElemProps As IElementProperties

        pGraphicsContainer = pMap
        pGraphicsContainer.Reset()
        pElement = pGraphicsContainer.Next

        pElemProps = pElement
        Do Until pElement Is Nothing

            If pElemProps.Name = "PlanCompare" Then

                pGraphicsContainer.DeleteElement(pElement)

                Exit Sub

            End If

            pElement = pGraphicsContainer.Next
            pElemProps = pElement
        Loop

    End Sub

End Class
