Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InPatientBLL
        Public Function GetPatientRecordData(ByVal ptNo As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetPatientVisitListData(ByVal ptNos As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal mode As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetOPConsultationData(ByVal ptNo As String, ByVal doCode As String, ByVal visitSlNo As String, ByVal canViewRestricted As Boolean) As DataTable
            Return New DataTable
        End Function

        Public Function GetCheckList() As DataTable
            Return New DataTable
        End Function

        Public Function GetCheckListDate(ByVal ptNo As String, ByVal ipNo As String, ByVal ckCode As String, ByVal mode As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetPatientAdmissonsListForPrint(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetCheckListDesc(ByVal ptNo As String, ByVal ckCode As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
