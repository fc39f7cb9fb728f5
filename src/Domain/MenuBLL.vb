Namespace Cylaza.Sysatro.CAS.Domain
    Public Class MenuBLL
        ''' <summary>The rights (CMENU_UNIQUEID) the user holds in the module's menu of that type.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT cmenu_uniqueid FROM user_menu_right" &
                " WHERE hocode = @p0 AND usercode = @p1 AND module = @p2 AND menu_type = @p3", hoCode, userCode, moduleCode, menuType)
        End Function

        ''' <summary>
        ''' The user's EMR menu rows (one per submenu), in category order ("C") or episode order ("E").
        ''' </summary>
        Public Function GetEmrMenu(ByVal userCode As String, ByVal userName As String, ByVal menuOrder As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT m.menu_name AS MenuName, m.menu_display_name AS MenuDisplayName, m.submenu_name AS SubMenuName," &
                " m.submenu_display_name AS SubMenuDisplayName, m.emc_param, m.edc_param" &
                " FROM emr_menu m JOIN user_menu u ON u.menu_id = m.menu_id WHERE u.usercode = @p0" &
                " ORDER BY CASE WHEN @p1 = 'E' THEN m.episode_order ELSE m.category_order END, m.submenu_order",
                userCode, menuOrder)
        End Function
    End Class
End Namespace
