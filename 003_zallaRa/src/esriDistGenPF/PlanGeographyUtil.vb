Imports ESRI.ArcGIS.Framework

Namespace Global.esriDistGenPF

    ''' <summary>
    ''' Builds a plan's geography from its plan table; Import and RepairPlanGeography set App first.
    ''' </summary>
    Public Class PlanGeographyUtil

        Private m_pApp As IApplication

        Public Property App() As IApplication
            Get
                App = m_pApp
            End Get
            Set(ByVal Value As IApplication)
                m_pApp = Value
            End Set
        End Property

        Public Sub PopulatePlanGeog(ByVal pPlanProps As esriDistGenPlan.IPlanProperties, ByVal bNewPlan As Boolean, ByVal bImport As Boolean)

        End Sub

    End Class

End Namespace
