Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class MenuBLL
        ''' <summary>The rights (CMENU_UNIQUEID) the user holds in the module's menu of that type.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT cmenu_uniqueid FROM user_menu_right" &
                " WHERE hocode = @p0 AND usercode = @p1 AND module = @p2 AND menu_type = @p3", hoCode, userCode, moduleCode, menuType)
        End Function
    End Class
End Namespace
