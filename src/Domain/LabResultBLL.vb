Namespace Cylaza.Sysatro.CAS.Domain
    Public Class LabResultBLL
        ''' <summary>The patient's lab results from fromDate to toDate (dd/MM/yyyy) as an HTML table; "" without any.</summary>
        Public Function LoadLabResult(ByVal doCode As String, ByVal ptNo As String, ByVal a3 As String, ByVal a4 As String, ByVal fromDate As String, ByVal toDate As String, ByVal a7 As String, ByVal a8 As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String, ByVal a15 As String, ByVal a16 As String, ByVal a17 As String, ByVal a18 As String, ByVal a19 As String, ByVal a20 As String, ByVal a21 As Boolean, ByVal a22 As Boolean, ByVal a23 As String, ByVal a24 As String, ByVal a25 As String, ByVal a26 As String) As String
            ' Of the many arguments only ptNo and the two dates reach the query. The column list,
            ' its FROM and the key column go to Results, which appends " = @p0", so the key
            ' column's name must end this text.
            Return Results("test_name AS ""Test"", result AS ""Result"", unit AS ""Unit"", normal_range AS ""Normal Range"" FROM lab_result WHERE pt_no", ptNo, fromDate, toDate)
        End Function

        ''' <summary>The doctor's radiology results from fromDate to toDate (dd/MM/yyyy) as an HTML table; "" without any.</summary>
        Public Function LoadRadiologyResult(ByVal doCode As String, ByVal a2 As String, ByVal a3 As String, ByVal fromDate As String, ByVal toDate As String, ByVal a6 As String, ByVal a7 As String, ByVal a8 As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String) As String
            ' Here doCode is the key, so radiology results are filtered by doctor, not by patient,
            ' and the text must again end with that column's name.
            Return Results("study_name AS ""Study"", report AS ""Report"" FROM radiology_result WHERE do_code", doCode, fromDate, toDate)
        End Function

        ''' <summary>
        ''' Prepends result_date formatted as the "Date" column and completes the WHERE clause.
        ''' PostgreSQL parses both date strings as DD/MM/YYYY, and BETWEEN on the date part includes
        ''' both ends, so a fromDate equal to toDate keeps every result of that day at any hour. The
        ''' quoted aliases keep their capitals as the table's headings, and HtmlTable returns ""
        ''' when nothing matches.
        ''' </summary>
        Private Function Results(ByVal columnsFromWhere As String, ByVal key As String, ByVal fromDate As String, ByVal toDate As String) As String
            Return GenFunction.HtmlTable(New ClassDbFunctions().GetDataTable("SELECT to_char(result_date, 'DD/MM/YYYY HH24:MI') AS ""Date"", " & columnsFromWhere &
                " = @p0 AND result_date::date BETWEEN to_date(@p1, 'DD/MM/YYYY') AND to_date(@p2, 'DD/MM/YYYY') ORDER BY result_date", key, fromDate, toDate))
        End Function
    End Class
End Namespace
