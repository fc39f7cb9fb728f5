Namespace Cylaza.Sysatro.CAS.Domain
    Public Class AllergiesBLL
        ''' <summary>
        ''' The patient's allergies of one type, oldest first: "D" medicines (GenericName,
        ''' MedicineItem), "X" others (ALGYTYPE, OTHERALLERGY).
        ''' </summary>
        Public Function RetrieveAsDt(ByVal ptNo As String, ByVal maxRows As Integer, ByVal allergyType As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT genericname, medicineitem, algytype, otherallergy FROM allergies" &
                " WHERE pt_no = @p0 AND allergy_type = @p1 ORDER BY slno LIMIT @p2", ptNo, allergyType, maxRows)
        End Function
    End Class
End Namespace
