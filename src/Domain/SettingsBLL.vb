Namespace Cylaza.Sysatro.CAS.Domain
    Public Class SettingsBLL
        ''' <summary>The site's settings (the one row of hospital_settings).</summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            ' LIMIT 1 without ORDER BY lets the database choose the row if several exist. With no
            ' row at all, Rows(0) throws rather than returning defaults.
            Dim r As DataRow = New ClassDbFunctions().GetDataTable("SELECT * FROM hospital_settings LIMIT 1").Rows(0)
            ' ToString turns a NULL column into an empty string, because DBNull.ToString returns
            ' an empty string.
            Return New HospitalSettingsDto With {.WebImagePath = r("web_image_path").ToString(),
                .EmergencyPhoneNumber = r("emergency_phone_number").ToString(), .HospitalSlogan = r("hospital_slogan").ToString()}
        End Function

        ''' <summary>The doctor's settings; the defaults when the doctor has no row.</summary>
        Public Function GetDoctorSettings(ByVal doCode As String) As DoctorSettingsDto
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("SELECT * FROM doctor_settings WHERE do_code = @p0", doCode)
            ' A doctor with no row gets a new DTO whose members keep their declared defaults, so
            ' callers receive an object rather than Nothing.
            If dt.Rows.Count = 0 Then Return New DoctorSettingsDto
            Dim r As DataRow = dt.Rows(0)
            ' The three flag columns are assigned without ToString, so unlike the two text columns
            ' a NULL in them is not turned into an empty string.
            Return New DoctorSettingsDto With {.FixedConsultPanel = r("fixed_consult_panel"),
                .HideTreatmentSummHospitalHead = r("hide_treatment_summ_hosp_head"), .HideTreatmentSummDrHead = r("hide_treatment_summ_dr_head"),
                .DrConsultType = r("dr_consult_type").ToString(), .DefaultDocLabel = r("default_doc_label").ToString()}
        End Function

        ''' <summary>The fields of the diabetic passport.</summary>
        Public Function GetDiabeticPassportSettings() As DataTable
            ' Rows come back in sort_order, so that column decides the order of the passport's
            ' fields.
            Return New ClassDbFunctions().GetDataTable("SELECT fld_name, fld_label FROM diabetic_passport_setting ORDER BY sort_order")
        End Function
    End Class
End Namespace
