Namespace Cylaza.Sysatro.CAS.Domain
    Public Class MenuBLL
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return New DataTable
        End Function

        Public Function GetEmrMenu(ByVal userCode As String, ByVal userName As String, ByVal menuOrder As String) As DataTable
            Return New DataTable
        End Function
    End Class
End Namespace
