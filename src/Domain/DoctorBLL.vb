Namespace Cylaza.Sysatro.CAS.Domain
    Public Class DoctorBLL
        ''' <summary>The doctors that meet the criteria, whose fields are the DoctorDto names (DoCode, ...).</summary>
        Public Function Retrieve(ByVal c As Criteria) As List(Of DoctorDto)
            ' Each criterion becomes " AND field op @pN", N being its index, so the values passed
            ' below line up with the placeholders. For example, (DoCode, =, D1) and (DocName,
            ' LIKE, A%) give " AND DoCode = @p0 AND DocName LIKE @p1". Only the value is a
            ' parameter; the field and the operator go into the SQL text as given.
            Dim where As String = String.Concat(c.Items.Select(Function(x, i) " AND " & x(0) & " " & x(1) & " @p" & i))
            ' The inner select renames the columns to the DoctorDto names, which PostgreSQL folds
            ' to lowercase, so criteria fields such as DoCode match them. The "WHERE true" lets
            ' every clause start with AND, so empty criteria return all doctors.
            Dim sql As String = "SELECT * FROM (SELECT d.do_code AS docode, d.salutation, d.doc_name AS docname, d.doc_qualification AS docqualification," &
                " d.doc_phone AS docphone, p.dept_name AS departmentname, d.speciality FROM doctor d LEFT JOIN department p ON p.dept_code = d.dept_code) d WHERE true" & where
            Return New ClassDbFunctions().GetDataTable(sql, c.Items.Select(Function(x) CObj(x(2))).ToArray()).AsEnumerable().Select(Function(r) New DoctorDto With {
                .DoCode = r("docode"), .Salutation = r("salutation") & "", .DocName = r("docname"), .DocQualification = r("docqualification") & "",
                .DocPhone = r("docphone") & "", .DepartmentName = r("departmentname") & "", .Speciality = r("speciality") & ""}).ToList()
        End Function

        ''' <summary>The doctors of the unit that the doctor works in: its main doctor, and each member with his designation.</summary>
        Public Function GetDeptDoctors(ByVal doCode As String, ByVal a2 As String, ByVal a3 As String) As DataTable
            ' The subquery finds the main doctors the given doctor is listed under. The outer
            ' query returns every dept_doctor row under them, joined twice to doctor for the main
            ' doctor's and the member's name and qualification. A doctor with no dept_doctor row
            ' gives an empty table.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT u.do_code, u.main_do_code AS maindoc_code, m.doc_name AS maindoc_name, m.doc_qualification AS maindoc_qual," &
                " a.doc_name AS asstdoc_name, a.doc_qualification AS doc_qual, u.dtc_desc" &
                " FROM dept_doctor u JOIN doctor m ON m.do_code = u.main_do_code JOIN doctor a ON a.do_code = u.do_code" &
                " WHERE u.main_do_code IN (SELECT main_do_code FROM dept_doctor WHERE do_code = @p0) ORDER BY u.do_code", doCode)
        End Function

        ''' <summary>
        ''' Returns a one-column table (sig), empty when no doctor has the code.
        ''' </summary>
        Public Function GetDoctorSignature(ByVal doCode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT signature AS sig FROM doctor WHERE do_code = @p0", doCode)
        End Function
    End Class
End Namespace
