Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class MenuBLL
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
