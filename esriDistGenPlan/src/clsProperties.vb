' Provides the two in-memory implementations of the form property contracts: SAFormProperties for
' _ISAFormProperties and SGFormProperties for _ISGFormProperties. Every property is implemented
' privately, so code outside the class reaches the values only through the interface type. Each
' getter returns its backing field unchanged, and each setter overwrites that field with no
' checks. Nothing is computed, validated or shared between instances, so an object just carries
' values from whoever sets them to whoever reads them. Both classes carry a ProgId so COM clients
' can create them by name.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Holds the SA form values. A new instance starts with Nothing for strings and objects, zero for
''' integers and False for SDEData.
''' </summary>
<System.Runtime.InteropServices.ProgId("SAFormProperties_NET.SAFormProperties")> Public Class SAFormProperties
    Implements _ISAFormProperties
    ''' <summary>
    ''' Backs Description. It stays Nothing until first set, so readers should allow for a null
    ''' string.
    ''' </summary>
    Private m_sDesc As String
    ''' <summary>
    ''' m_nSumOpt and m_nSumUniv hold whatever totals the caller supplies; this class never adds to
    ''' them.
    ''' </summary>
    Private m_nSumOpt As Integer
    Private m_nSumUniv As Integer
    Private m_sOptFld As String
    ''' <summary>
    ''' m_pWorkspace backs PlanWorkspace and m_pSourceWorkspace backs SourceWorkspace. These are
    ''' separate references and may point to different workspaces.
    ''' </summary>
    Private m_pWorkspace As IWorkspace
    Private m_sPlanWSPath As String
    Private m_bSDEData As Boolean
    Private m_pSGFeatureClass As IFeatureClass
    Private m_sSAKeyFld As String
    Private m_sSAName As String
    Private m_nSANameID As Integer
    Private m_sSASourceType As String
    Private m_bSingleSource As Boolean
    Private m_sSourceDataName As String
    Private m_sSourceDataSetPath As String
    Private m_pSourceWorkspace As IWorkspace
    Private m_sUnivFld As String
    ''' <summary>
    ''' m_pSATable exists only in this class; SGFormProperties stores a feature class instead.
    ''' </summary>
    Private m_pSATable As ITable
    ''' <summary>
    ''' Backs SWPropertySet. The setter stores the reference it is given, not a copy, so later
    ''' changes made through that property set show through here.
    ''' </summary>
    Private m_pPropertySet As IPropertySet

    ''' <summary>
    ''' Returns the field through VB's assignment to the property name. The setter accepts any
    ''' value, including Nothing or an empty string.
    ''' </summary>
    Private Property _ISAFormProperties_Description() As String Implements _ISAFormProperties.Description
        Get
            _ISAFormProperties_Description = m_sDesc
        End Get
        Set(ByVal Value As String)
            m_sDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts zero and negative numbers unchanged. With Option Strict Off, a wider
    ''' value that does not fit in Integer raises an overflow when it is converted for the call.
    ''' </summary>
    Private Property _ISAFormProperties_nSumOptFldVal() As Integer Implements _ISAFormProperties.nSumOptFldVal
        Get
            _ISAFormProperties_nSumOptFldVal = m_nSumOpt
        End Get
        Set(ByVal Value As Integer)
            m_nSumOpt = Value
        End Set
    End Property
    Private Property _ISAFormProperties_nSumUnivFldVal() As Integer Implements _ISAFormProperties.nSumUnivFldVal
        Get
            _ISAFormProperties_nSumUnivFldVal = m_nSumUniv
        End Get
        Set(ByVal Value As Integer)
            m_nSumUniv = Value
        End Set
    End Property
    Private Property _ISAFormProperties_OptFld() As String Implements _ISAFormProperties.OptFld
        Get
            _ISAFormProperties_OptFld = m_sOptFld
        End Get
        Set(ByVal Value As String)
            m_sOptFld = Value
        End Set
    End Property
    ''' <summary>
    ''' PlanWorkspace and PlanWSPath are independent, so setting one does not update the other. A
    ''' caller that changes the path must also set the workspace itself.
    ''' </summary>
    Private Property _ISAFormProperties_PlanWorkspace() As IWorkspace Implements _ISAFormProperties.PlanWorkspace
        Get
            _ISAFormProperties_PlanWorkspace = m_pWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_pWorkspace = Value
        End Set
    End Property

    Private Property _ISAFormProperties_PlanWSPath() As String Implements _ISAFormProperties.PlanWSPath
        Get
            _ISAFormProperties_PlanWSPath = m_sPlanWSPath
        End Get
        Set(ByVal Value As String)
            m_sPlanWSPath = Value
        End Set
    End Property

    ''' <summary>
    ''' SAKeyFld is stored as text only, and no check is made that the field exists in SATable.
    ''' </summary>
    Private Property _ISAFormProperties_SAKeyFld() As String Implements _ISAFormProperties.SAKeyFld
        Get
            _ISAFormProperties_SAKeyFld = m_sSAKeyFld
        End Get
        Set(ByVal Value As String)
            m_sSAKeyFld = Value
        End Set
    End Property

    Private Property _ISAFormProperties_SAName() As String Implements _ISAFormProperties.SAName
        Get
            _ISAFormProperties_SAName = m_sSAName
        End Get
        Set(ByVal Value As String)
            m_sSAName = Value
        End Set
    End Property

    ''' <summary>
    ''' SANameID and SAName are set separately and are not kept in step by this class.
    ''' </summary>
    Private Property _ISAFormProperties_SANameID() As Integer Implements _ISAFormProperties.SANameID
        Get
            _ISAFormProperties_SANameID = m_nSANameID
        End Get
        Set(ByVal Value As Integer)
            m_nSANameID = Value
        End Set
    End Property

    Private Property _ISAFormProperties_SASourceType() As String Implements _ISAFormProperties.SASourceType
        Get
            _ISAFormProperties_SASourceType = m_sSASourceType
        End Get
        Set(ByVal Value As String)
            m_sSASourceType = Value
        End Set
    End Property

    Private Property _ISAFormProperties_SourceDataSetName() As String Implements _ISAFormProperties.SourceDataSetName
        Get
            _ISAFormProperties_SourceDataSetName = m_sSourceDataName
        End Get
        Set(ByVal Value As String)
            m_sSourceDataName = Value
        End Set
    End Property

    ''' <summary>
    ''' SourceDataSetName and SourceDataSetPath are stored separately, and nothing here joins them
    ''' into one path.
    ''' </summary>
    Private Property _ISAFormProperties_SourceDataSetPath() As String Implements _ISAFormProperties.SourceDataSetPath
        Get
            _ISAFormProperties_SourceDataSetPath = m_sSourceDataSetPath
        End Get
        Set(ByVal Value As String)
            m_sSourceDataSetPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Like PlanWorkspace, SourceWorkspace has no link to SourceDataSetPath, so each must be set on
    ''' its own.
    ''' </summary>
    Private Property _ISAFormProperties_SourceWorkspace() As IWorkspace Implements _ISAFormProperties.SourceWorkspace
        Get
            _ISAFormProperties_SourceWorkspace = m_pSourceWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_pSourceWorkspace = Value
        End Set
    End Property

    Private Property _ISAFormProperties_SWPropertySet() As IPropertySet Implements _ISAFormProperties.SWPropertySet
        Get
            _ISAFormProperties_SWPropertySet = m_pPropertySet
        End Get
        Set(ByVal Value As IPropertySet)
            m_pPropertySet = Value
        End Set
    End Property

    Private Property _ISAFormProperties_UnivFld() As String Implements _ISAFormProperties.UnivFld
        Get
            _ISAFormProperties_UnivFld = m_sUnivFld
        End Get
        Set(ByVal Value As String)
            m_sUnivFld = Value
        End Set
    End Property

    ''' <summary>
    ''' SATable belongs only to the SA contract and has no counterpart in SGFormProperties.
    ''' </summary>
    Private Property _ISAFormProperties_SATable() As ITable Implements _ISAFormProperties.SATable
        Get
            _ISAFormProperties_SATable = m_pSATable
        End Get
        Set(ByVal Value As ITable)
            m_pSATable = Value
        End Set
    End Property

    ''' <summary>
    ''' SDEData reads False on a new instance until a caller sets it.
    ''' </summary>
    Private Property _ISAFormProperties_SDEData() As Boolean Implements _ISAFormProperties.SDEData
        Get
            _ISAFormProperties_SDEData = m_bSDEData
        End Get
        Set(ByVal Value As Boolean)
            m_bSDEData = Value
        End Set
    End Property
End Class

''' <summary>
''' Holds the SG form values. It follows the same pattern as SAFormProperties but keeps a feature
''' class and a SingleSource flag in place of a table.
''' </summary>
<System.Runtime.InteropServices.ProgId("SGFormProperties_NET.SGFormProperties")> Public Class SGFormProperties
    Implements _ISGFormProperties
    Private m_sDesc As String
    Private m_nSumOpt As Integer
    Private m_nSumUniv As Integer
    Private m_sOptFld As String
    Private m_pWorkspace As IWorkspace
    Private m_sPlanWSPath As String
    Private m_bSDEData As Boolean
    ''' <summary>
    ''' Backs SGFeatureClass, the member that takes the place of SAFormProperties' table.
    ''' </summary>
    Private m_pSGFeatureClass As IFeatureClass
    Private m_sSGKeyFld As String
    Private m_sSGName As String
    Private m_nSGNameID As Integer
    Private m_sSGSourceType As String
    ''' <summary>
    ''' Backs SingleSource and reads False until set.
    ''' </summary>
    Private m_bSingleSource As Boolean
    Private m_sSourceDataName As String
    Private m_sSourceDataSetPath As String
    Private m_pSourceWorkspace As IWorkspace
    Private m_sUnivFld As String
    Private m_pPropertySet As IPropertySet

    ''' <summary>
    ''' Uses the same pass-through pattern as the SA class: the getter returns the field and the
    ''' setter overwrites it.
    ''' </summary>
    Private Property _ISGFormProperties_Description() As String Implements _ISGFormProperties.Description
        Get
            _ISGFormProperties_Description = m_sDesc
        End Get
        Set(ByVal Value As String)
            m_sDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' Sums are stored as given. Changing UnivFld or OptFld does not recompute them, so callers
    ''' must keep names and sums consistent themselves.
    ''' </summary>
    Private Property _ISGFormProperties_nSumOptFldVal() As Integer Implements _ISGFormProperties.nSumOptFldVal
        Get
            _ISGFormProperties_nSumOptFldVal = m_nSumOpt
        End Get
        Set(ByVal Value As Integer)
            m_nSumOpt = Value
        End Set
    End Property

    Private Property _ISGFormProperties_nSumUnivFldVal() As Integer Implements _ISGFormProperties.nSumUnivFldVal
        Get
            _ISGFormProperties_nSumUnivFldVal = m_nSumUniv
        End Get
        Set(ByVal Value As Integer)
            m_nSumUniv = Value
        End Set
    End Property

    Private Property _ISGFormProperties_OptFld() As String Implements _ISGFormProperties.OptFld
        Get
            _ISGFormProperties_OptFld = m_sOptFld
        End Get
        Set(ByVal Value As String)
            m_sOptFld = Value
        End Set
    End Property

    Private Property _ISGFormProperties_PlanWorkspace() As IWorkspace Implements _ISGFormProperties.PlanWorkspace
        Get
            _ISGFormProperties_PlanWorkspace = m_pWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_pWorkspace = Value
        End Set
    End Property

    Private Property _ISGFormProperties_PlanWSPath() As String Implements _ISGFormProperties.PlanWSPath
        Get
            _ISGFormProperties_PlanWSPath = m_sPlanWSPath
        End Get
        Set(ByVal Value As String)
            m_sPlanWSPath = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SDEData() As Boolean Implements _ISGFormProperties.SDEData
        Get
            _ISGFormProperties_SDEData = m_bSDEData
        End Get
        Set(ByVal Value As Boolean)
            m_bSDEData = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the feature class reference as given; Nothing is accepted and returned unchanged.
    ''' </summary>
    Private Property _ISGFormProperties_SGFeatureClass() As IFeatureClass Implements _ISGFormProperties.SGFeatureClass
        Get
            _ISGFormProperties_SGFeatureClass = m_pSGFeatureClass
        End Get
        Set(ByVal Value As IFeatureClass)
            m_pSGFeatureClass = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SGKeyFld() As String Implements _ISGFormProperties.SGKeyFld
        Get
            _ISGFormProperties_SGKeyFld = m_sSGKeyFld
        End Get
        Set(ByVal Value As String)
            m_sSGKeyFld = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SGName() As String Implements _ISGFormProperties.SGName
        Get
            _ISGFormProperties_SGName = m_sSGName
        End Get
        Set(ByVal Value As String)
            m_sSGName = Value
        End Set
    End Property

    ''' <summary>
    ''' SGNameID and SGName are set independently of each other.
    ''' </summary>
    Private Property _ISGFormProperties_SGNameID() As Integer Implements _ISGFormProperties.SGNameID
        Get
            _ISGFormProperties_SGNameID = m_nSGNameID
        End Get
        Set(ByVal Value As Integer)
            m_nSGNameID = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SGSourceType() As String Implements _ISGFormProperties.SGSourceType
        Get
            _ISGFormProperties_SGSourceType = m_sSGSourceType
        End Get
        Set(ByVal Value As String)
            m_sSGSourceType = Value
        End Set
    End Property

    ''' <summary>
    ''' SingleSource is only stored here, and nothing in this class acts on its value.
    ''' </summary>
    Private Property _ISGFormProperties_SingleSource() As Boolean Implements _ISGFormProperties.SingleSource
        Get
            _ISGFormProperties_SingleSource = m_bSingleSource
        End Get
        Set(ByVal Value As Boolean)
            m_bSingleSource = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SourceDataSetName() As String Implements _ISGFormProperties.SourceDataSetName
        Get
            _ISGFormProperties_SourceDataSetName = m_sSourceDataName
        End Get
        Set(ByVal Value As String)
            m_sSourceDataName = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SourceDataSetPath() As String Implements _ISGFormProperties.SourceDataSetPath
        Get
            _ISGFormProperties_SourceDataSetPath = m_sSourceDataSetPath
        End Get
        Set(ByVal Value As String)
            m_sSourceDataSetPath = Value
        End Set
    End Property

    Private Property _ISGFormProperties_SourceWorkspace() As IWorkspace Implements _ISGFormProperties.SourceWorkspace
        Get
            _ISGFormProperties_SourceWorkspace = m_pSourceWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            m_pSourceWorkspace = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the property set by reference alongside SourceWorkspace. Neither value is derived from
    ''' the other.
    ''' </summary>
    Private Property _ISGFormProperties_SWPropertySet() As IPropertySet Implements _ISGFormProperties.SWPropertySet
        Get
            _ISGFormProperties_SWPropertySet = m_pPropertySet
        End Get
        Set(ByVal Value As IPropertySet)
            m_pPropertySet = Value
        End Set
    End Property

    ''' <summary>
    ''' UnivFld holds only a field name, and no total is read from that field here.
    ''' </summary>
    Private Property _ISGFormProperties_UnivFld() As String Implements _ISGFormProperties.UnivFld
        Get
            _ISGFormProperties_UnivFld = m_sUnivFld
        End Get
        Set(ByVal Value As String)
            m_sUnivFld = Value
        End Set
    End Property


End Class
