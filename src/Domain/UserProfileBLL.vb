Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' User profile reads.
    ''' </summary>
    Public Class UserProfileBLL

        ''' <summary>
        ''' The user of the code given, or all users for an empty code: UserCode and UserName.
        ''' </summary>
        Public Function GetDatatable(ByVal code As String) As DataTable
            Return GenFunction.GetDataTable("SELECT usercode AS ""UserCode"", username AS ""UserName"" FROM userprofile " &
                "WHERE @p0 = '' OR usercode = @p0", code)
        End Function

    End Class

End Namespace
