' Stands in for the COM release calls of System.Runtime.InteropServices.Marshal: the host's objects are managed here, not COM, so there is nothing to release.
Namespace Global.System.Runtime.InteropServices
    Friend NotInheritable Class Marshal
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            Return 0
        End Function

        Public Shared Function FinalReleaseComObject(ByVal o As Object) As Integer
            Return 0
        End Function
    End Class
End Namespace
