' Holds descriptive settings for one plan and its current district: identifiers, the plan's table
' and workspace location, the key-field layout, and the field names used for statistics. Each
' property is bound to IStatsPlanProperties. Getters return the backing field, and setters store
' the value as given, with no checks or side effects. Until set, the strings are Nothing and the
' numbers are zero.
Imports System.Runtime.InteropServices

' Created 12/02/2005
' Note: Originally in common components. But redefined as plan methods!

<ProgId("StatsPlanProperties_NET.StatsPlanProperties")> _
Public Class StatsPlanProperties
	Implements IStatsPlanProperties

    ''' <summary>
    ''' Backing fields, one per property. Nothing here validates or derives them, so each holds
    ''' exactly what its last setter stored.
    ''' </summary>
    Private m_sCurrDistName As String
    Private m_nCurrDistNumber As Integer
    Private m_sDistCaption As String
    Private m_nPlanID As Integer
    Private m_sPlanName As String
    Private m_sPlanTable As String
    Private m_sPlanWSPath As String
    Private m_sSGKeyFld As String
    ''' <summary>
    ''' The key field type is kept as a Short, matching the interface property, while its width is
    ''' an Integer.
    ''' </summary>
    Private m_nSGKeyFldType As Short
    Private m_nSGKeyFldWidth As Integer
    Private m_sTargetFld As String
    Private m_sUniverseFld As String

    ''' <summary>
    ''' Private with Implements, so the property is hidden on the class itself and reachable only
    ''' through an IStatsPlanProperties reference.
    ''' </summary>
    Private Property CurrentDistrictName() As String Implements IStatsPlanProperties.CurrentDistrictName
        Get
            CurrentDistrictName = m_sCurrDistName
        End Get
        Set(ByVal Value As String)
            m_sCurrDistName = Value
        End Set
    End Property

    Private Property CurrentDistrictNumber() As Integer Implements IStatsPlanProperties.CurrentDistrictNumber
        Get
            CurrentDistrictNumber = m_nCurrDistNumber
        End Get
        Set(ByVal Value As Integer)
            m_nCurrDistNumber = Value
        End Set
    End Property

    Private Property DistrictCaption() As String Implements IStatsPlanProperties.DistrictCaption
        Get
            DistrictCaption = m_sDistCaption
        End Get
        Set(ByVal Value As String)
            m_sDistCaption = Value
        End Set
    End Property

    Private Property PlanID() As Integer Implements IStatsPlanProperties.PlanID
        Get
            PlanID = m_nPlanID
        End Get
        Set(ByVal Value As Integer)
            m_nPlanID = Value
        End Set
    End Property

    Private Property PlanName() As String Implements IStatsPlanProperties.PlanName
        Get
            PlanName = m_sPlanName
        End Get
        Set(ByVal Value As String)
            m_sPlanName = Value
        End Set
    End Property

    Private Property PlanTable() As String Implements IStatsPlanProperties.PlanTable
        Get
            PlanTable = m_sPlanTable
        End Get
        Set(ByVal Value As String)
            m_sPlanTable = Value
        End Set
    End Property

    Private Property PlanWorkspacePath() As String Implements IStatsPlanProperties.PlanWorkspacePath
        Get
            PlanWorkspacePath = m_sPlanWSPath
        End Get
        Set(ByVal Value As String)
            m_sPlanWSPath = Value
        End Set
    End Property

    Private Property SGKeyFld() As String Implements IStatsPlanProperties.SGKeyFld
        Get
            SGKeyFld = m_sSGKeyFld
        End Get
        Set(ByVal Value As String)
            m_sSGKeyFld = Value
        End Set
    End Property

    Private Property SGKeyFldType() As Short Implements IStatsPlanProperties.SGKeyFldType
        Get
            SGKeyFldType = m_nSGKeyFldType
        End Get
        Set(ByVal Value As Short)
            m_nSGKeyFldType = Value
        End Set
    End Property

    Private Property SGKeyFldWidth() As Integer Implements IStatsPlanProperties.SGKeyFldWidth
        Get
            SGKeyFldWidth = m_nSGKeyFldWidth
        End Get
        Set(ByVal Value As Integer)
            m_nSGKeyFldWidth = Value
        End Set
    End Property

    Private Property TargetFieldName() As String Implements IStatsPlanProperties.TargetFieldName
        Get
            TargetFieldName = m_sTargetFld
        End Get
        Set(ByVal Value As String)
            m_sTargetFld = Value
        End Set
    End Property

    Private Property UniverseFieldName() As String Implements IStatsPlanProperties.UniverseFieldName
        Get
            UniverseFieldName = m_sUniverseFld
        End Get
        Set(ByVal Value As String)
            m_sUniverseFld = Value
        End Set
    End Property

End Class
