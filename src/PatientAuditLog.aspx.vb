Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Web
Imports System.Web.Services

Partial Public Class OP_PatientAuditLog
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Shared helper instance; every session check, client script, date parse and log write on this
    ''' page goes through it.
    ''' </summary>
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' _FDate and _TDate are filled by ConvertToDate from the dd/MM/yyyy text boxes. A new page
    ''' object is built on each request, so they hold values only within one request.
    ''' </summary>
    Dim _FDate As Date
    Dim _TDate As Date
    ''' <summary>
    ''' Starts empty on each request and only grows, one " AND ..." SQL clause per filled search
    ''' field, in the order the checks run.
    ''' </summary>
    Dim _Filter As String = ""
    Private Mods As String = ""
    ''' <summary>
    ''' Holds the module short name passed to the print script; stays empty when "All" is selected.
    ''' </summary>
    Dim _FModules As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        _genFun.CheckSession()
        ' The dates default to today, formatted with the invariant culture so the text matches the
        ' dd/MM/yyyy pattern ConvertToDate expects later. LoadModule must run before LoadRepeater,
        ' because LoadRepeater reads ddlModule.SelectedValue to build its filter.
        If Not Page.IsPostBack Then
            txtFrom.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            txtTo.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            LoadModule()
            LoadRepeater()
            Mods = Request.QueryString("Module")
            _genFun.RunScript(Me, "SetDatatable();", True)
        Else
            ' Postbacks only re-queue DateFunction here; the button handlers below do the
            ' reloading.
            _genFun.RunScript(Me, "DateFunction();", True)
        End If

    End Sub
    ''' <summary>
    ''' The "All" item is inserted at index 0 with value "ALL", which LoadRepeater and
    ''' btnPrint_ServerClick compare against to skip the module filter. A Module query-string value
    ''' preselects that module and disables the list. A failure is only logged, leaving the list as
    ''' bound so far.
    ''' </summary>
    Private Sub LoadModule()
        Dim _NewDB As New OutPatientBLL
        Dim _DT As New DataTable
        Try
            _DT = _NewDB.GetModule()
            ddlModule.DataSource = _DT
            ddlModule.DataTextField = "MODL_NAME"
            ddlModule.DataValueField = "SHT_NAME"
            ddlModule.DataBind()
            ddlModule.Items.Insert(0, (New ListItem("All", "ALL")))
            If Not IsNothing(Request.QueryString("Module")) Then
                Mods = Request.QueryString("Module")
                ddlModule.SelectedValue = Mods
                ddlModule.DataBind()
                ddlModule.Enabled = False
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Validates the date range, builds _Filter from the search fields, queries the audit log and
    ''' binds the repeater. It also toggles the print/export buttons and the no-data panel through
    ''' client script.
    ''' </summary>
    Private Sub LoadRepeater()
        Dim _NewDB As New OutPatientBLL
        Dim _DT As New DataTable
        Try
            ' An empty date shows a warning and exits before any query, leaving the repeater as it
            ' was. An unparseable date throws, and the catch logs it and shows the message.
            If txtFrom.Value.Trim.Length > 0 Then
                If _genFun.ConvertToDate(txtFrom.Value.Trim, _FDate, "dd/MM/yyyy") = False Then Throw New Exception("Error in From Date Format !")
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Must Enter From Date ')", False)
                txtFrom.Focus()
                Exit Sub
            End If
            If txtTo.Value.Trim.Length > 0 Then
                If _genFun.ConvertToDate(txtTo.Value.Trim, _TDate, "dd/MM/yyyy") = False Then Throw New Exception("Error in To Date Format !")
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Must Enter To Date ')", False)
                txtTo.Focus()
                Exit Sub
            End If

            ' A From date even one day after the To date stops here with a warning and no query.
            If _FDate > _TDate Then
                _genFun.RunScript(Me, "ShowError('Warning','From Date Must be Less than To Date ')", False)
                txtFrom.Focus()
                Exit Sub
            End If

            ' Single quotes are doubled before being placed in the SQL literal, so a patient
            ' number typed as O'N becomes 'O''N'. The module value is also upper-cased. PT_NO and
            ' IPNO use LIKE with % on both sides, so "123" matches any number containing 123.
            If ddlModule.SelectedValue <> "ALL" Then _Filter &= " AND APC_MODULE ='" & ddlModule.SelectedItem.Value.Trim.ToUpper().Replace("'", "''") & "' "
            If ddlActivity.SelectedIndex > 0 Then _Filter &= " AND APC_ACTION ='" & ddlActivity.Value.Trim.Replace("'", "''") & "'"
            If txtPateintNo.Value.Trim.Length > 0 Then _Filter &= " AND PT_NO LIKE '%" & txtPateintNo.Value.Trim.Replace("'", "''") & "%' "
            If txtPatientIpNo.Value.Trim.Length > 0 Then _Filter &= " AND IPNO LIKE '%" & txtPatientIpNo.Value.Trim.Replace("'", "''") & "%' "

            ' The date range goes as separate arguments; only the extra conditions travel in
            ' _Filter.
            _DT = _NewDB.GetAuditLogReport(_FDate, _TDate, _Filter)

            If _DT.Rows.Count > 0 Then
                rptAuditLog.DataSource = _DT
                rptAuditLog.DataBind()
                _genFun.RunScript(Me, "$('#btnPrint').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#btnExportExcel').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#divNoData').hide();", True)
            Else
                ' Binding Nothing clears rows left from an earlier search. The patient number box
                ' is emptied only when nothing is found.
                rptAuditLog.DataSource = Nothing
                rptAuditLog.DataBind()
                _genFun.RunScript(Me, "$('#divNoData').show();", True)
                txtPateintNo.Value = ""
                _genFun.RunScript(Me, "$('#btnPrint').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "$('#btnExportExcel').attr('disabled', 'disabled');", True)
            End If
            _genFun.RunScript(Me, "DateFunction();", True)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "')", False)
        End Try
    End Sub
    ''' <summary>
    ''' SetDatatable is queued after the reload so the client table setup runs on the freshly bound
    ''' rows.
    ''' </summary>
    Protected Sub btnSearch_ServerClick(sender As Object, e As System.EventArgs) Handles btnSearch.ServerClick
        LoadRepeater()
        _genFun.RunScript(Me, "SetDatatable();", True)
    End Sub
    ''' <summary>
    ''' Renders whatever the repeater currently holds into HTML and sends it with an Excel content
    ''' type under the name PatientAuditLog.xls; it does not query the database again.
    ''' </summary>
    Protected Sub btnExportExcel_ServerClick(sender As Object, e As EventArgs) Handles btnExportExcel.ServerClick
        Try

            Response.Clear()
            Response.Charset = ""
            Response.Buffer = True
            Response.ClearContent()
            Response.AddHeader("content-disposition", "inline; filename=PatientAuditLog.xls")
            Response.ContentType = "application/vnd.excel"
            Dim SW As New StringWriter()
            Dim HTW As New HtmlTextWriter(SW)


            rptAuditLog.RenderControl(HTW)

            Response.Write(SW.ToString())
            Response.End()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' The empty body stops the base page from rejecting RenderControl on a control rendered
    ''' outside the server form, which the Excel export relies on.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub
    ''' <summary>
    ''' Repeats LoadRepeater's date checks, then hands the raw search values to the client-side
    ''' PrintLabOutput function instead of querying here.
    ''' </summary>
    Protected Sub btnPrint_ServerClick(sender As Object, e As EventArgs) Handles btnPrint.ServerClick
        Try
            If txtFrom.Value.Trim.Length > 0 Then
                If _genFun.ConvertToDate(txtFrom.Value.Trim, _FDate, "dd/MM/yyyy") = False Then Throw New Exception("Error in From Date Format !")
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Must Enter From Date ')", False)
                txtFrom.Focus()
                Exit Sub
            End If
            If txtTo.Value.Trim.Length > 0 Then
                If _genFun.ConvertToDate(txtTo.Value.Trim, _TDate, "dd/MM/yyyy") = False Then Throw New Exception("Error in To Date Format !")
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Must Enter To Date ')", False)
                txtTo.Focus()
                Exit Sub
            End If
            If ddlModule.SelectedValue <> "ALL" Then _FModules = ddlModule.SelectedItem.Value.Trim
            If ddlActivity.SelectedIndex > 0 Then _Filter &= " AND APC_ACTION ='" & ddlActivity.Value.Trim & "'"
            If txtPateintNo.Value.Trim.Length > 0 Then _Filter &= " AND PT_NO LIKE '%" & txtPateintNo.Value.Trim & "%' "
            If txtPatientIpNo.Value.Trim.Length > 0 Then _Filter &= " AND IPNO LIKE '%" & txtPatientIpNo.Value.Trim & "%' "
            ' Each argument goes through JavaScriptStringEncode so quotes or backslashes in user
            ' input cannot end the single-quoted script literals early.
            _genFun.RunScript(Me, "PrintLabOutput('" & HttpUtility.JavaScriptStringEncode(txtFrom.Value) & "','" & HttpUtility.JavaScriptStringEncode(txtTo.Value) & "','" & HttpUtility.JavaScriptStringEncode(_FModules) & "','" & HttpUtility.JavaScriptStringEncode(ddlActivity.Value.Trim) & "','" & HttpUtility.JavaScriptStringEncode(txtPateintNo.Value.Trim) & "','" & HttpUtility.JavaScriptStringEncode(txtPatientIpNo.Value.Trim) & "');", True)
            _genFun.RunScript(Me, "SetDatatable();", True)
        Catch ex As Exception
            ' _Filter is used only in this log text; the print call itself receives the individual
            ' field values.
            _genFun.AddToLogFile("Failed to Print_ServerClick :" & "PrintLabOutput(" & txtFrom.Value & "," & txtTo.Value & ",'" & _Filter & "','" & _FModules & "');", Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Error','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "')", False)
        End Try

    End Sub
    ''' <summary>
    ''' Page method callable from client script; trims the input and returns PatientBLL's converted
    ''' patient number.
    ''' </summary>
    <WebMethod>
    Public Shared Function PatientNoConvert(Ptno As String) As String
        Dim _PatientBLL As New PatientBLL
        Return _PatientBLL.PatientNumberConvert(Ptno.Trim())
    End Function
    ''' <summary>
    ''' Numeric input gets the session HoCode prefix plus the number zero-padded to 8 digits, so
    ''' "123" becomes HoCode &amp; "00000123". Otherwise the first two characters are kept and the
    ''' rest is padded, so "IP45" becomes "IP00000045". If the rest is not numeric, CLng throws.
    ''' Blank input returns "".
    ''' </summary>
    <WebMethod>
    Public Shared Function GetIpNumber(Ipno As String) As String
        Dim _ipno As String = ""
        If Ipno.Trim.Length > 0 Then
            If IsNumeric(Ipno) Then
                _ipno = HttpContext.Current.Session("HoCode") & Ipno.Trim().PadLeft(8, "0"c)
            Else
                _ipno = Left(Ipno, 2) + Format(CLng(Mid(Ipno, 3, Len(Ipno))), "00000000")
            End If
        End If
        Return _ipno
    End Function

    ''' <summary>
    ''' Resets the patient fields, the activity and both dates to today, then reloads; the module
    ''' selection is left as it is.
    ''' </summary>
    Protected Sub btnClear_ServerClick(sender As Object, e As EventArgs) Handles btnClear.ServerClick
        txtPateintNo.Value = ""
        txtPatientIpNo.Value = ""
        ddlActivity.SelectedIndex = 0
        txtFrom.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        txtTo.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        LoadRepeater()
    End Sub

End Class
