' Builds the doctor's accordion menu for the patient record page from the rows
' MenuBLL.GetUserMenuData returns for the session user and the "PR" and "E" arguments. Rows are
' grouped by MenuGroupId, and each new group opens a radio input, label and article block. Each
' row becomes a div whose data-url carries the patient and visit values from the request. The
' markup replaces menuContainer's content, and any exception is logged and reported by returning
' False.
Imports System.Data
Imports System.Text
Imports CylazaFx40.Sysatro.CAS.Core.BaseClasses
Imports System.Drawing
Imports Cylaza.Sysatro.CAS.Domain
Imports CylazaFx40.Sysatro.CAS.Domain
Imports System.Web
Imports System.IO
Imports CylazaFx40.Sysatro.CAS.Core
Partial Public Class PR_PatientRecord
    Inherits System.Web.UI.Page

    Protected WithEvents ScriptManager1 As System.Web.UI.ScriptManager
    Protected WithEvents drpMenuOrder As System.Web.UI.WebControls.DropDownList
    Protected WithEvents menuContainer As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents updateProgress1 As System.Web.UI.UpdateProgress
    Protected WithEvents btnRefreshAllergy As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnRefreshPatientInfo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hdnSession As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents UpdPanelAllergy As System.Web.UI.UpdatePanel
    Protected WithEvents OpConsult As System.Web.UI.HtmlControls.HtmlForm

    Public Sub New()
    End Sub

#Region "Readonly Declarations"
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
#End Region

#Region "Load Menu"
    Private Function LoadDoctorsMenu() As Boolean
        Dim mnuBLL As New MenuBLL()
        Dim ResultData As DataTable = New DataTable()
        Try
            ' The session values are passed as they are, so missing session keys reach the
            ' business layer as Nothing.
            ResultData = mnuBLL.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "PR", "E", "")

            Dim ls_ul_html As New StringBuilder
            ' This starts at 0, so the first row always starts a group, and the later check stops
            ' closing tags from being written before any group exists.
            Dim li_MenuGroup As Integer

            Dim ls_url As String = ""
            For Each dRow As DataRow In ResultData.Select()
                ' Grouping depends on rows of the same group arriving together. A group id that
                ' shows up again later opens a second block with the same input id.
                If li_MenuGroup <> dRow("MenuGroupId") Then
                    If li_MenuGroup > 0 Then
                        ls_ul_html.AppendLine("</article>")
                        ls_ul_html.AppendLine("</div>")
                    End If
                    ls_ul_html.AppendLine("<div class='divMenuGroup'>")
                    ls_ul_html.AppendLine("<input id='ac-" & dRow("MenuGroupId") & "' name='accordion' type='radio' />")
                    ls_ul_html.AppendLine("<label class='GroupTitle' for='ac-" & dRow("MenuGroupId") & "'>" & dRow("MenuGroup") & "</label>")
                    ls_ul_html.AppendLine("<article class='ac-medium'>")
                End If

                ls_url = dRow("MenuUrl")
                ' The patient number is joined with "&" when the URL already has a query string
                ' and with "?" otherwise. For example, "Notes.aspx" with pt_no 12 becomes
                ' "Notes.aspx?Pt_No=12", and the visit values follow.
                If ls_url.IndexOf("?") > -1 Then
                    ' IndexOf must be greater than 0, so a URL that starts with "exturl" gets no
                    ' placeholder replacement. Replace is case-sensitive, so placeholders must be
                    ' lowercase to match.
                    If ls_url.ToLower().IndexOf("exturl") > 0 Then
                        ls_url = ls_url.Replace("@visitdate", Request("VisitDate"))
                        ls_url = ls_url.Replace("@pt_no", Request("pt_no"))
                        ls_url = ls_url.Replace("@docode", Request("DoCode"))
                        ls_url = ls_url.Replace("@visitno", Request("VisitNo"))
                        ls_url = ls_url.Replace("@usercode", Session("UserCode"))
                    End If
                    ls_url = ls_url & "&Pt_No=" & Request("pt_no")
                Else
                    ls_url = ls_url & "?Pt_No=" & Request("pt_no")
                End If
                ls_url = ls_url & "&VisitNo=" & Request("VisitNo")
                ls_url = ls_url & "&DoCode=" & Request("DoCode")
                ls_url = ls_url & "&VisitDate=" & Request("VisitDate")
                ' The ExtUrl class uses the same position test on the final URL.
                ls_ul_html.AppendLine("<div id='" & dRow("MenuId") & "' data-url='" & HttpUtility.HtmlAttributeEncode(ls_url) & "' class='SMenu " & IIf(ls_url.ToLower().IndexOf("exturl") > 0, "ExtUrl", "") & "'>" & dRow("MenuName") & "</div>")

                li_MenuGroup = dRow("MenuGroupId")
            Next
            ' This closes the last open group, since the loop only closes a group when the next
            ' one starts.
            If li_MenuGroup > 0 Then
                ls_ul_html.AppendLine("</article>")
                ls_ul_html.AppendLine("</div>")
            End If
            ' With no rows, the builder holds nothing, so a no-rights message is shown in its
            ' place.
            If ResultData.Rows.Count > 0 Then
                menuContainer.InnerHtml = ls_ul_html.ToString
            Else
                menuContainer.InnerHtml = "<div style='margin-top:10px;padding-left:10px;font-size:12px;'>There is no menu available for you. You have no rights !<div>"
            End If
            Return True
        Catch ex As Exception
            ' The log entry records the method name, the exception message and the raw request
            ' URL.
            Dim GenFn As New GenFunction
            GenFn.AddToLogFile("Method : " & (System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

#End Region

End Class
