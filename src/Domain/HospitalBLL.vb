Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Hospital reads.
    ''' </summary>
    Public Class HospitalBLL

        ''' <summary>
        ''' The hospital of the code given: HoCode, HospitalName and Address.
        ''' </summary>
        Public Function GetDatatable(ByVal hoCode As String) As DataTable
            Return GenFunction.GetDataTable("SELECT hocode AS ""HoCode"", hospitalname AS ""HospitalName"", address AS ""Address"" " &
                "FROM hospital WHERE hocode = @p0", hoCode)
        End Function

    End Class

End Namespace
