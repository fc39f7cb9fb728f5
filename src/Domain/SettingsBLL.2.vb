Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class SettingsBLL
        ''' <summary>The fields of the diabetic passport.</summary>
        Public Function GetDiabeticPassportSettings() As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT fld_name, fld_label FROM diabetic_passport_setting ORDER BY sort_order")
        End Function
    End Class
End Namespace
