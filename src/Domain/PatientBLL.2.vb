Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class PatientBLL
        ''' <summary>The patient numbers (PTC_SUBPTNO) merged into the patient's record.</summary>
        Public Function GetPatientRelations(ByVal ptNo As String, ByVal active As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT ptc_subptno FROM patient_relation WHERE pt_no = @p0 AND active = @p1 ORDER BY ptc_subptno", ptNo, active)
        End Function
    End Class
End Namespace
