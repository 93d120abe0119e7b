Imports ESRI.ArcGIS.Geometry

''' <summary>
''' One district: number, name, colour and shape.
''' </summary>
Public Class DxDistrict
    Implements IDxDistrict
    Public Property Color() As Integer Implements IDxDistrict.Color
    Public Property DistrictNumber() As Integer Implements IDxDistrict.DistrictNumber
    Public Property Name() As String Implements IDxDistrict.Name
    Public Property Shape() As IGeometry Implements IDxDistrict.Shape
End Class

''' <summary>
''' The district list, indexed from 0 in the order the districts were added.
''' </summary>
Public Class DxDistricts
    Implements IDxDistricts
    Private m_colDistricts As New List(Of IDxDistrict)

    Public Property DistrictNameField() As Integer Implements IDxDistricts.DistrictNameField
    Public Property DistrictIDField() As Integer Implements IDxDistricts.DistrictIDField

    Default Public ReadOnly Property District(ByVal iIndex As Integer) As IDxDistrict Implements IDxDistricts.District
        Get
            Return m_colDistricts(iIndex)
        End Get
    End Property

    Public ReadOnly Property DistrictCount() As Integer Implements IDxDistricts.DistrictCount
        Get
            Return m_colDistricts.Count
        End Get
    End Property

    Public Sub AddDistrict(ByRef pDistrict As IDxDistrict) Implements IDxDistricts.AddDistrict
        m_colDistricts.Add(pDistrict)
    End Sub

    ''' <summary>
    ''' Inserts before the first district with a higher number, so a list kept this way stays sorted.
    ''' </summary>
    Public Sub AddOrderedDistrict(ByRef pDistrict As IDxDistrict) Implements IDxDistricts.AddOrderedDistrict
        Dim i As Integer = 0
        Do While i < m_colDistricts.Count AndAlso m_colDistricts(i).DistrictNumber <= pDistrict.DistrictNumber
            i = i + 1
        Loop
        m_colDistricts.Insert(i, pDistrict)
    End Sub

    Public Sub DeleteAll() Implements IDxDistricts.DeleteAll
        m_colDistricts.Clear()
    End Sub

    Public Sub DeleteDistrict(ByVal iIndex As Integer) Implements IDxDistricts.DeleteDistrict
        m_colDistricts.RemoveAt(iIndex)
    End Sub

    Public Sub InsertDistrict(ByVal iIndex As Integer, ByRef pDistrict As IDxDistrict) Implements IDxDistricts.InsertDistrict
        m_colDistricts.Insert(iIndex, pDistrict)
    End Sub

    ''' <summary>
    ''' A new list of new districts with the same values, so changing a copy's shapes leaves this list as it is.
    ''' </summary>
    Public Function Copy() As IDxDistricts Implements IDxDistricts.Copy
        Dim pCopy As New DxDistricts
        Dim pDist As IDxDistrict
        For Each pFrom As IDxDistrict In m_colDistricts
            pDist = New DxDistrict
            pDist.Color = pFrom.Color
            pDist.DistrictNumber = pFrom.DistrictNumber
            pDist.Name = pFrom.Name
            pDist.Shape = pFrom.Shape
            pCopy.AddDistrict(pDist)
        Next
        pCopy.DistrictIDField = DistrictIDField
        pCopy.DistrictNameField = DistrictNameField
        Return pCopy
    End Function
End Class
