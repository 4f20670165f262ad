Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Blood bank reads for the print views.
    ''' </summary>
    Public Class BloodBankBLL

        ''' <summary>
        ''' The hospital's stock, one row per component of a bag, with whole days since bleeding
        ''' and until expiry (negative once expired).
        ''' </summary>
        Public Function BloodStockSituationDetails(ByVal hoCode As String) As DataTable
            Return GenFunction.GetDataTable("SELECT s.bagno AS ""BAGNO"", g.bgc_alias AS ""BLOODGROUPNAME"", s.componentname AS ""COMPONENTNAME"", " &
                "current_date - s.bleeddate AS ""BLEEDAFTERDAYS"", s.expirydate - current_date AS ""DAYSTOEXPIRE"" " &
                "FROM bloodstock s JOIN bloodgroup g ON g.bgc_code = s.bgc_code WHERE s.hocode = @p0 ORDER BY s.bagno, s.componentname", hoCode)
        End Function

        ''' <summary>
        ''' The blood group of the code given, or all of them for an empty code, in display order.
        ''' </summary>
        Public Function GetBloodGroups(ByVal code As String) As DataTable
            Return GenFunction.GetDataTable("SELECT bgc_code AS ""BGC_Code"", bgc_alias AS ""BGC_Alias"" FROM bloodgroup " &
                "WHERE @p0 = '' OR bgc_code::text = @p0 ORDER BY bgc_code", code)
        End Function

        ''' <summary>
        ''' The hospital's cross-matched units, one row each.
        ''' </summary>
        Public Function GetCrossMatchDataForPrint(ByVal hoCode As String) As DataTable
            Return GenFunction.GetDataTable("SELECT c.bagno AS ""BagNo"", g.bgc_alias AS ""BloodGroup"" FROM crossmatch c " &
                "JOIN bloodgroup g ON g.bgc_code = c.bgc_code WHERE c.hocode = @p0", hoCode)
        End Function

    End Class

End Namespace
