' Contract for an indexed district collection with add, ordered add, insert, delete-all,
' delete-one and copy, plus integer DistrictNameField and DistrictIDField settings.
Option Strict Off
Option Explicit On

Public Interface IDxDistricts
    Default ReadOnly Property District(ByVal iIndex As Integer) As IDxDistrict
    ReadOnly Property DistrictCount() As Integer
    Sub AddDistrict(ByRef pDistrict As IDxDistrict)
    Sub AddOrderedDistrict(ByRef pDistrict As IDxDistrict)
    Sub DeleteAll()
    Sub DeleteDistrict(ByVal iIndex As Integer)
    Sub InsertDistrict(ByVal iIndex As Integer, ByRef pDistrict As IDxDistrict)
    Property DistrictNameField() As Integer
    Property DistrictIDField() As Integer
    Function Copy() As IDxDistricts
End Interface
