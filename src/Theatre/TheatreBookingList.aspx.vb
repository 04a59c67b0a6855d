Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports Cylaza.Mediware.CAS.Domain
Imports System.Data
Imports System.Web.UI
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Services
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.IO

''' <summary>
''' Page that lists theatre bookings for a date range, narrows them by search fields and summary
''' tiles, and lets the user mail or print the rows they tick. Page_Load redraws the date controls
''' on every request. The list is bound on first load and by the refresh button with no extra
''' filter. The show button turns the search boxes into SQL condition fragments and hands them to
''' FillRepeater. Hidden inputs carry the date range, the tile filter and the focus target between
''' browser and server.
''' </summary>
Public Class Theatre_TheatreBookingList
    Inherits System.Web.UI.Page

    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress
    Protected WithEvents BtnLoadHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hidLabBackDays As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnshow As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmbWiseSelection As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents txtID As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents hidID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtPtName As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtSurgon As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtSurgery As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents rptBookingList As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents DivRepeater As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divVvipReq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radVvip As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divVipreq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radVip As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divHpReq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radHp As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divipreq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radIp As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divopreq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radOp As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divEmerg As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radEmergency As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents divtotReq As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radTotal As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents hdnTotTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidFRMdt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidTOdt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidfilter As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents updMailProgress As Global.System.Web.UI.UpdateProgress
    Protected WithEvents DRPdesig As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LBLerrEmail As Global.System.Web.UI.WebControls.Label
    Protected WithEvents updMail As Global.System.Web.UI.UpdatePanel
    Protected WithEvents btnMail As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnPrint As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents printcontent As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btnRefreshs As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents SpnVip As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SpnVVip As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SpnOp As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SpnIp As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgEmergency As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SpnEmerg As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents hidEmail As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidDesigCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidDesigDesc As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidFocus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents UpdHome As Global.System.Web.UI.UpdatePanel

    ''' <summary>
    ''' Helper used by the instance methods for session checks, script registration, date parsing,
    ''' logging and mail; the shared web methods cannot reach it and create their own when they need
    ''' one.
    ''' </summary>
    Private _genFn As New GenFunction

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call _genFn.CheckSession()
        ' The date controls are redrawn on postbacks too, so the client pickers always show the
        ' current hidden from/to values. Only the first GET binds the list here; postbacks depend
        ' on a button handler to rebind.
        Call DrawDateSelection()
        If Page.IsPostBack = False Then
            Call FillRepeater()
        End If
    End Sub

    ''' <summary>
    ''' _filter is either empty or a run of conditions that each end in " and ". The outlet and
    ''' primary-booking conditions are added the same way, so the string handed to GetBookingList
    ''' always ends in " and ".
    ''' </summary>
    Private Sub FillRepeater(Optional ByVal _filter As String = "")
        Dim dtList As New DataTable
        Dim bll As New TheaterBLL
        Dim FrmDt As Date, toDt As Date
        Try
            ' Quotes are stripped and the trimmed values are written back to the boxes. btnshow
            ' has already built its filter from these boxes, with quotes doubled, before it calls
            ' here. Only the surgeon text read below, and the next postback, see the stripped
            ' values.
            txtID.Value = txtID.Value.Replace("'", "").Trim
            txtPtName.Value = txtPtName.Value.Replace("'", "").Trim
            txtSurgon.Value = txtSurgon.Value.Replace("'", "").Trim
            txtSurgery.Value = txtSurgery.Value.Replace("'", "").Trim

            ' The dates come from hidden inputs in dd/MM/yyyy form, set by DrawDateSelection or
            ' the client pickers. On any failure a warning is shown, the focus target is stored,
            ' and the method leaves without touching data, so the repeater keeps whatever it
            ' showed before.
            If _genFn.ConvertToDate(hidFRMdt.Value.Trim, FrmDt, "dd/MM/yyyy") = False Then
                _genFn.RunScript(Me, "ShowError('Warning','Invalid from date');$('#txtFrmDate').focus();", True)
                hidFocus.Value = "#txtFrmDate"
                Exit Sub
            End If
            If _genFn.ConvertToDate(hidTOdt.Value.Trim, toDt, "dd/MM/yyyy") = False Then
                _genFn.RunScript(Me, "ShowError('Warning','Invalid to date');$('#txtToDate').focus();", True)
                hidFocus.Value = "#txtToDate"
                Exit Sub
            End If

            ' Equal dates pass, so a one-day range is allowed; only a to-date earlier than the
            ' from-date is rejected.
            If toDt < FrmDt Then
                _genFn.RunScript(Me, "ShowError('Warning','To date should be greater than or equal to from date');$('#txtToDate').focus();", True)
                hidFocus.Value = "#txtToDate"
                Exit Sub
            End If

            ' Both branches add the same outlet restriction, using the session's outlet code. With
            ' a caller filter, it follows that filter's trailing " and ".
            If _filter.Trim.Length = 0 Then
                _filter = " THEATBOOK.TH_CODE IN (SELECT  THEATRE.TH_CODE FROM THEATRE WHERE THEATRE.OU_CODE='" + Session("OutletCode").ToString + "') and "
            Else
                _filter = _filter + " THEATBOOK.TH_CODE IN (SELECT  THEATRE.TH_CODE FROM THEATRE WHERE THEATRE.OU_CODE='" + Session("OutletCode").ToString + "') and "
            End If

            ' nvl replaces a null flag with 'Y', so bookings whose primary flag is null are
            ' treated as primary and kept.
            _filter = _filter + "  nvl(THEATBOOK.TBC_PRIMARY,'Y')='Y' and "

            dtList = bll.GetBookingList(FrmDt, toDt, _filter, Trim(Session("HoCode")))
            ' Every summary tile is reset to the default colours first, so at most one tile is
            ' highlighted by the filter branch below.
            _genFn.RunScript(Me, "$('.SummaryNote').css('background-color','#fff');", True)
            _genFn.RunScript(Me, "$('.SummaryCount').css('background-color','rgb(109, 105, 98)');", True)
            ' The surgeon search runs in memory on the returned rows, not in SQL, with wildcards
            ' on both sides, so "RAJ" matches any surgeon containing it. With no match, an empty
            ' table without columns replaces the list, and the row-count check below then zeroes
            ' every counter.
            If Len(Trim(txtSurgon.Value)) > 0 AndAlso dtList.Rows.Count > 0 Then
                If dtList.Select("Surgon like '%" & UCase(txtSurgon.Value) & "%'").Count > 0 Then
                    dtList = dtList.Select("Surgon like '%" & UCase(txtSurgon.Value) & "%'").CopyToDataTable()
                Else
                    dtList = New DataTable
                End If
            End If
            ' dtAll keeps the full result. dtList may later be replaced by a filtered copy, so the
            ' tile counts always describe every booking in the range, not just the rows on screen.
            Dim dtAll As DataTable = dtList
            If dtList.Rows.Count > 0 Then
                ' hidfilter holds a DataTable filter expression set in the browser when a tile is
                ' clicked, such as "IPNO is NULL"; "All" means no narrowing. It is cleared after
                ' use, so the next postback shows the full list unless a tile is clicked again.
                If hidfilter.Value.Length > 0 Then 'based on filter
                    ' The "All" path binds and returns at once. It skips clearing hidfilter,
                    ' making the list visible and recomputing the counters.
                    If Trim(hidfilter.Value) = "All" Then
                        dtList.AcceptChanges()
                        rptBookingList.DataSource = dtList
                        rptBookingList.DataBind()
                        Exit Sub
                    End If

                    ' The expression is evaluated once to test for matches and again to copy them.
                    ' With no match, an empty table is bound, focus goes to the table's search
                    ' input, hidfilter is cleared and the counters are not recomputed.
                    If dtList.Select(Trim(hidfilter.Value)).Count > 0 Then
                        dtList = dtList.Select(Trim(hidfilter.Value)).CopyToDataTable()
                        dtList.AcceptChanges()
                        rptBookingList.DataSource = dtList
                        rptBookingList.DataBind()
                        ' Only these four exact expressions (after trimming) get an orange tile;
                        ' any other expression that matches is bound without a highlight.
                        Select Case Trim(hidfilter.Value)
                            Case "IPNO is not NULL"
                                _genFn.RunScript(Me, "$('div[id*=divipreq]').parent().find('.SummaryNote').css('background-color','orange');", True)
                                _genFn.RunScript(Me, "$('div[id*=divipreq]').parent().find('.SummaryCount').css('background-color','orange');", True)
                            Case "IPNO is NULL"
                                _genFn.RunScript(Me, "$('div[id*=divopreq]').parent().find('.SummaryNote').css('background-color','orange');", True)
                                _genFn.RunScript(Me, "$('div[id*=divopreq]').parent().find('.SummaryCount').css('background-color','orange');", True)
                            Case "PTC_PTTYPE='VI'"
                                _genFn.RunScript(Me, "$('div[id*=divVipreq]').parent().find('.SummaryNote').css('background-color','orange');", True)
                                _genFn.RunScript(Me, "$('div[id*=divVipreq]').parent().find('.SummaryCount').css('background-color','orange');", True)
                            Case "PTC_PTTYPE='VV'"
                                _genFn.RunScript(Me, "$('div[id*=divVvipReq]').parent().find('.SummaryNote').css('background-color','orange');", True)
                                _genFn.RunScript(Me, "$('div[id*=divVvipReq]').parent().find('.SummaryCount').css('background-color','orange');", True)
                        End Select
                    Else
                        rptBookingList.DataSource = New DataTable
                        rptBookingList.DataBind()
                        _genFn.RunScript(Me, "$('input[aria-controls=tblBookingList]').focus();", True)
                        hidFocus.Value = "input[aria-controls=tblBookingList]"
                        hidfilter.Value = ""
                        Exit Sub
                    End If
                Else 'no filter ie. total request
                    ' With no tile filter, every row is bound and focus goes to the input whose
                    ' aria-controls points at tblBookingList.
                    rptBookingList.DataSource = dtList
                    rptBookingList.DataBind()
                    _genFn.RunScript(Me, "$('input[aria-controls=tblBookingList]').focus();", True)
                    hidFocus.Value = "input[aria-controls=tblBookingList]"
                End If
                hidfilter.Value = ""
                DivRepeater.Visible = True

                ' The IP and OP counts split on whether IPNO is null, so they add up to the total.
                ' For example, 10 bookings with 3 IP numbers give IP 3 and OP 7. VIP, VVIP and
                ' emergency are separate subsets. Each tile's div and its matching span get the
                ' same number.
                divtotReq.InnerText = dtAll.Rows.Count()
                divVipreq.InnerText = dtAll.Select("PTC_PTTYPE='VI'").Count()
                SpnVip.InnerText = divVipreq.InnerText
                divVvipReq.InnerText = dtAll.Select("PTC_PTTYPE='VV'").Count()
                SpnVVip.InnerText = divVvipReq.InnerText
                divipreq.InnerText = dtAll.Select("IPNO is not NULL").Count()
                SpnIp.InnerText = divipreq.InnerText
                divopreq.InnerText = dtAll.Select("IPNO is NULL").Count()
                SpnOp.InnerText = divopreq.InnerText
                divEmerg.InnerText = dtAll.Select("TBC_EMERGENCY='Y'").Count()
                SpnEmerg.InnerText = divEmerg.InnerText
            Else
                ' With no rows, an empty table is bound so the old rows disappear, and the
                ' counters are set to 0.
                rptBookingList.DataSource = New DataTable
                rptBookingList.DataBind()
                _genFn.RunScript(Me, "$('input[aria-controls=tblBookingList]').focus();", True)
                hidFocus.Value = "input[aria-controls=tblBookingList]"
                DivRepeater.Visible = True
                divtotReq.InnerText = 0
                divVipreq.InnerText = 0
                SpnVip.InnerText = 0
                divVvipReq.InnerText = 0
                SpnVVip.InnerText = 0
                divipreq.InnerText = 0
                SpnIp.InnerText = 0
                divipreq.InnerText = 0
                SpnOp.InnerText = 0
                divopreq.InnerText = 0
                divEmerg.InnerText = 0
                SpnEmerg.InnerText = 0
            End If
        Catch ex As Exception
            ' The log gets the method name, message and request URL; the user sees only a generic
            ' error.
            _genFn.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Error','Something went wrong');", True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' A DBNull value gives "". The length test uses the trimmed text but the cut uses the
    ''' untrimmed text. With Len 3, "abcdef" gives "abc", but "  abc" (trimmed length 3) comes back
    ''' unchanged with its spaces. Protected so the page markup can call it.
    ''' </summary>
    Protected Function TrimString(ByVal obj As Object, ByVal Len As Integer) As String
        If IsDBNull(obj) Then Return ""
        If obj.ToString.Trim.Length > Len Then
            Return obj.ToString.Substring(0, Len)
        Else
            Return obj.ToString
        End If
    End Function

    ''' <summary>
    ''' DBNull gives "". Otherwise the value is shown as day/month/year with a 12-hour clock and
    ''' AM/PM. The invariant culture keeps separators and the AM/PM text independent of the server
    ''' culture. CDate throws for a value that is not a date.
    ''' </summary>
    Protected Function DTString(ByVal obj As Object) As String
        If IsDBNull(obj) Then Return ""
        Return CDate(obj).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Escapes first for a single-quoted JavaScript string, then for an HTML attribute, because the
    ''' result sits inside a double-quoted onclick. The browser undoes the attribute encoding before
    ''' the script is parsed, so this order is needed. DBNull becomes "".
    ''' </summary>
    Private Shared Function ScriptArg(ByVal obj As Object) As String
        Return HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(obj.ToString))
    End Function

    <WebMethod(EnableSession:=True)>
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim dt As New DataTable
        Dim strb As New StringBuilder
        Dim _genFn As GenFunction
        Try
            ' Len of a missing session value is 0, so an expired session returns the message
            ' before any lookup runs.
            If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                strb.AppendLine("<Ul>")
                strb.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                strb.AppendLine("</Ul>")
                Return strb.ToString
            End If
            ' Only "Desig" is handled; any other Type returns an empty string.
            Select Case paramData("Type")
                Case "Desig"
                    Dim bll As New TheaterBLL
                    ' "D" looks up doctors and "N" looks up nurses. Any other Who leaves dt as a
                    ' new empty table, which gives "No Data Found".
                    If paramData("Who") = "D" Then
                        dt = bll.GetDoctors(HttpContext.Current.Session("HoCode"), paramData("sFilter"))
                    ElseIf paramData("Who") = "N" Then
                        dt = bll.GetNurses(HttpContext.Current.Session("HoCode"), paramData("sFilter"))
                    End If
                    If dt.Rows.Count > 0 Then
                        strb.AppendLine("<Ul style='white-space: nowrap;'>")
                        For Each row As DataRow In dt.Rows
                            If paramData("Who") = "D" Then
                                ' The onclick passes the proper-cased name, the code and the
                                ' lower-cased email to InsertNurseORDoctors. The visible text is
                                ' HTML-encoded, and then each case-insensitive match of the
                                ' encoded, regex-escaped filter is wrapped in a red span. The span
                                ' holds the typed filter text, so "ra" typed against "Rajan" shows
                                ' a lower-case "ra". CStr throws if the name column is null.
                                strb.AppendLine("<li><a href='javascript:void(0)' onclick=""" + "javascript:InsertNurseORDoctors('" + ScriptArg(StrConv(CStr(row("DoctorWithTitle")), VbStrConv.ProperCase)) + "','" & ScriptArg(row("do_Code")) & "','" & ScriptArg(row("DOC_EMAIL").ToString.ToLower()) & "');" & """>" & Regex.Replace(HttpUtility.HtmlEncode(StrConv(CStr(row("DoctorWithTitle")), VbStrConv.ProperCase)), Regex.Escape(HttpUtility.HtmlEncode(paramData("sFilter"))), "<span style='color:red'>" & HttpUtility.HtmlEncode(paramData("sFilter")) & "</span>", RegexOptions.IgnoreCase) & "</a></li>")
                            ElseIf paramData("Who") = "N" Then
                                ' Same as the doctor branch, but the nurse name keeps its stored
                                ' case and the email is not lower-cased.
                                strb.AppendLine("<li><a href='javascript:void(0)' onclick=""javascript:InsertNurseORDoctors('" & ScriptArg(row("NR_NAME")) & "','" & ScriptArg(row("NR_ID")) & "','" & ScriptArg(row("NRC_EMAIL")) & "');" & """>" & Regex.Replace(HttpUtility.HtmlEncode(row("NR_NAME").ToString), Regex.Escape(HttpUtility.HtmlEncode(paramData("sFilter"))), "<span style='color:red'>" & HttpUtility.HtmlEncode(paramData("sFilter")) & "</span>", RegexOptions.IgnoreCase) & "</a></li>")
                            End If
                        Next
                        strb.AppendLine("</Ul>")
                    Else
                        strb.AppendLine("<Ul>")
                        strb.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        strb.AppendLine("</Ul>")
                    End If
            End Select
            Return strb.ToString
        Catch ex As Exception
            ' A shared method has no page instance, so a new helper is created just for logging.
            _genFn = New GenFunction
            _genFn.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "Error Happens"
        End Try
    End Function

    Protected Sub btnshow_ServerClick(sender As Object, e As EventArgs) Handles btnshow.ServerClick
        ' formatPtno is registered before the filter is built; it runs in the browser after the
        ' response.
        _genFn.RunScript(Me, "formatPtno();", True)

        ' Each fragment ends in " and " and doubles single quotes so the text stays inside the SQL
        ' literal, in the form FillRepeater expects. Surgeon is not added here; FillRepeater
        ' filters it in memory.
        Dim _filter As String = ""
        If Len(Trim(txtID.Value)) > 0 Then
            ' The dropdown index picks the field: 0 searches IP number, 1 searches patient number;
            ' other indexes add nothing. Both inner branches for index 0 produce the same
            ' condition.
            If cmbWiseSelection.SelectedIndex = 0 Then
                If txtID.Value.Trim.Length > 0 Then
                    _filter = _filter + "  THEATBOOK.IP_NO like  '%" + txtID.Value.Trim().Replace("'", "''") + "%'  and "
                Else
                    _filter = _filter + " THEATBOOK.IP_NO like '%" + txtID.Value.Trim().Replace("'", "''") + "%'  and "
                End If
            ElseIf cmbWiseSelection.SelectedIndex = 1 Then
                If Len(Trim(txtID.Value)) > 0 AndAlso Len(Trim(hidID.Value)) = 0 Then
                    ' Pads the typed number to 10 characters with leading zeros, so "123" becomes
                    ' "0000000123". Right keeps the last 10, so a longer entry loses its leading
                    ' characters. The LIKE condition below still uses the raw typed text.
                    hidID.Value = Microsoft.VisualBasic.Right("0000000000" & txtID.Value.Trim, 10)
                End If
                _filter = _filter + " THEATBOOK.pt_no like  '%" + txtID.Value.Trim().Replace("'", "''") + "%' and "
            End If
        End If

        If Len(Trim(txtPtName.Value)) > 0 Then
            ' The name and surgery text are upper-cased before the LIKE, with wildcards on both
            ' sides.
            _filter = _filter & " PATIENT.PTC_PTNAME like '%" & UCase(txtPtName.Value).Replace("'", "''") & "%' and "
        End If
        If Len(Trim(txtSurgery.Value)) > 0 Then
            _filter = _filter & " SURMAST.SRC_DESC like '%" & UCase(txtSurgery.Value).Replace("'", "''") & "%' and "
        End If
        Call FillRepeater(_filter)
    End Sub

    ''' <summary>
    ''' Val reads the leading number of a dd/MM/yyyy string, so "05/03/…" gives 5. An empty value or
    ''' one starting with 0 gives 0. The Or checks both fields, and if either is not positive both
    ''' are reset, to today and seven days later.
    ''' </summary>
    Public Sub DrawDateSelection()
        Dim FrmDt As String, toDt As String
        _genFn.RunScript(Me, "$('#CurDate').css('display','block');", True)
        _genFn.RunScript(Me, "$('#CurDate').css('background-color','transparent');", True)
        _genFn.RunScript(Me, "$('#CurDate').css('color','#222');", True)
        _genFn.RunScript(Me, "$('#CurDate').removeClass('PageTitle');", True)
        If Val(hidFRMdt.Value) <= 0 Or Val(hidTOdt.Value) <= 0 Then
            FrmDt = New GenFunction().GetDateString(Now.Date, "dd/MM/yyyy")
            toDt = New GenFunction().GetDateString(Now.Date.AddDays(7), "dd/MM/yyyy")
            hidFRMdt.Value = FrmDt
            hidTOdt.Value = toDt
        Else
            FrmDt = hidFRMdt.Value
            toDt = hidTOdt.Value
        End If
        ' Both dates are placed in single-quoted script literals, so they are JavaScript-encoded.
        _genFn.RunScript(Me, "DrawDTCntrls('" + HttpUtility.JavaScriptStringEncode(FrmDt) + "', '" + HttpUtility.JavaScriptStringEncode(toDt) + "');", True)
    End Sub

    <WebMethod()>
    Public Shared Function PatientNoConvert(Ptno As String) As String
        Dim bll As New PatientBLL
        Return bll.PatientNumberConvert(Ptno.Trim)
    End Function

    ''' <summary>
    ''' Returns the IP number only when the patient type is "I", ignoring case and spaces. A null
    ''' IP, a null or missing type, "O" or any other type gives "NO". For example, "IP12" with " i "
    ''' returns "IP12", and with "O" returns "NO".
    ''' </summary>
    Protected Function CheckIPOP(ByVal obj As Object, Optional objPatType As Object = Nothing) As String
        If IsDBNull(obj) Or IsDBNull(objPatType) Or IsNothing(objPatType) Then
            Return "NO"
        ElseIf UCase(Trim(objPatType.ToString)) = "O" Then
            Return "NO"
        ElseIf UCase(Trim(objPatType.ToString)) = "I" Then
            Return obj.ToString
        End If
        Return "NO"
    End Function

    ''' <summary>
    ''' Fills the hospital placeholders in the template held by the caller's string, using the first
    ''' row of the hospital table. An empty table throws at Rows(0), and prepareMail's handler
    ''' catches it. Mail mode fills [BHospitalName], print mode blanks it, and any other mode leaves
    ''' it. Always returns True.
    ''' </summary>
    Private Function HospitalInformationIncReport(ByRef _FileData As String, processType As String) As Boolean
        Dim hosBll As New HospitalBLL
        Dim dtHosp As DataTable = hosBll.RetrieveAsDt

        Dim strAddress As String = ""
        _FileData = _FileData.Replace("[HospitalName]", CStr(dtHosp.Rows(0)("HospitalName")))

        If processType = "M" Then
            _FileData = _FileData.Replace("[BHospitalName]", CStr(dtHosp.Rows(0)("HospitalName")))
        ElseIf processType = "P" Then
            _FileData = _FileData.Replace("[BHospitalName]", "")
        End If

        ' Non-null address parts are joined with line breaks, so parts A, null and C give "A<br/>
        ' C". Phone and email are added with labels. When nothing comes before them, phone starts
        ' with a break and email does not.
        If Not IsDBNull(dtHosp.Rows(0)("HospitalAddress1")) Then
            strAddress = dtHosp.Rows(0)("HospitalAddress1")
        End If
        If Not IsDBNull(dtHosp.Rows(0)("HospitalAddress2")) Then
            If strAddress.Trim.Length > 0 Then
                strAddress = strAddress + "<br/> " & dtHosp.Rows(0)("HospitalAddress2")
            Else
                strAddress = dtHosp.Rows(0)("HospitalAddress2")
            End If
        End If
        If Not IsDBNull(dtHosp.Rows(0)("HospitalAddress3")) Then
            If strAddress.Trim.Length > 0 Then
                strAddress = strAddress + "<br/> " & dtHosp.Rows(0)("HospitalAddress3")
            Else
                strAddress = dtHosp.Rows(0)("HospitalAddress3")
            End If
        End If
        If Not IsDBNull(dtHosp.Rows(0)("HospitalAddress4")) Then
            If strAddress.Trim.Length > 0 Then
                strAddress = strAddress + "<br/> " & dtHosp.Rows(0)("HospitalAddress4")
            Else
                strAddress = dtHosp.Rows(0)("HospitalAddress4")
            End If
        End If
        If Not IsDBNull(dtHosp.Rows(0)("HospitalPhone")) Then
            If strAddress.Trim.Length > 0 Then
                strAddress = strAddress + "<br/>Phone : " & dtHosp.Rows(0)("HospitalPhone")
            Else
                strAddress = "<br/>Phone: " & dtHosp.Rows(0)("HospitalPhone")
            End If
        End If
        If Not IsDBNull(dtHosp.Rows(0)("HospitalEmail")) Then
            If strAddress.Trim.Length > 0 Then
                strAddress = strAddress + "<br/> Email : " & dtHosp.Rows(0)("HospitalEmail")
            Else
                strAddress = "Email : " & dtHosp.Rows(0)("HospitalEmail")
            End If
        End If

        _FileData = _FileData.Replace("[Address]", strAddress)

        Return True
    End Function

    ''' <summary>
    ''' processType "M" mails the ticked rows and "P" prints them. The rows are read from hidden
    ''' inputs posted with each repeater item, not reloaded from the database. Mail mode needs a
    ''' recipient address in hidEmail; without one it throws into the handler, which shows the mail
    ''' failure message.
    ''' </summary>
    Public Sub prepareMail(processType As String)
        Try
            If Len(hidEmail.Value.Trim) <= 0 AndAlso processType = "M" Then
                Throw New Exception("Error, Mail Not Send")
            End If
            Dim _FileData As String = ""
            Dim _bookList As String = ""
            Dim _selectedRow As String = ""
            ' The template is read from the html folder under the application root. It is
            ' HTML-decoded as a whole before the placeholders are replaced.
            Dim strFilePath As String = Server.MapPath("~") + "/html/"
            Dim _templateFile As New System.IO.FileInfo(strFilePath & "TheatreBookList.htm")
            Dim templateReader As System.IO.StreamReader = _templateFile.OpenText()
            _FileData = Server.HtmlDecode(templateReader.ReadToEnd())
            templateReader.Close()

            ' Hospital details go in first, then the recipient's designation text, HTML-encoded.
            Call HospitalInformationIncReport(_FileData, processType)
            _FileData = _FileData.Replace("[Doctor]", HttpUtility.HtmlEncode(hidDesigDesc.Value.Trim))

            _bookList += "<div >"
            _bookList += "<table id='tblsecondBookList' style='margin-top: 5px;margin-left: 20px;' width='100%'   cellspacing='0' cellpadding='0' >"
            _bookList += "<thead> "
            _bookList += "<tr> "
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Sl#</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Patient#</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>IP No</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Gender/Age</th>"
            _bookList += "       <th  width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Diagnosis</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Theatre</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Scheduled Time</th>"
            _bookList += "       <th nowrap width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Surgeon</th>"
            _bookList += "       <th  width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Surgery</th>"
            _bookList += "       <th  width='1%' style='text-align:left;font-size:10pt;height:20px;border-bottom: 1px #e5e5e5 solid;'>Aneasthesia</th>"
            _bookList += "</tr>"
            _bookList += "</thead> "
            _bookList += "<tbody> "
            ' Set once any row is ticked; when no row is ticked, the method warns and stops after
            ' the loop, before anything is mailed or printed.
            Dim _isselect As Boolean = False
            With rptBookingList
                ' Repeater.Items holds only the data rows, so the header and footer templates are
                ' never searched for these controls.
                For i As Integer = 0 To .Items.Count - 1
                    If (CType(.Items.Item(i).FindControl("chkRoWSelect"), CheckBox).Checked = True) Then
                        If _isselect = False Then
                            _isselect = True
                        End If
                        ' Collects the booking keys as a comma list with a trailing comma, such as
                        ' "12,15,", which print mode passes to printIt.
                        _selectedRow = _selectedRow + CType(.Items.Item(i).FindControl("hidTBSlno"), HtmlInputHidden).Value.Trim + ","
                        _bookList += "<tr> "
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidSlno"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidPtno"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidIPNO"), HtmlInputHidden).Value.Trim) + "</td>"
                        ' Age is shown as years, months and days, each from its own hidden field.
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'><span>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidGender"), HtmlInputHidden).Value.Trim) + " / </span>"
                        _bookList += "       <span style='color: #FF4500;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidYRage"), HtmlInputHidden).Value.Trim) + "</span>"
                        _bookList += "       <span style='margin-left: -3px;'>Y&nbsp;</span><span style='color: #FF4500;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidMAge"), HtmlInputHidden).Value.Trim) + "</span>"
                        _bookList += "       <span style='margin-left: -3px;'>M&nbsp;</span><span style='color: #FF4500;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidDAge"), HtmlInputHidden).Value.Trim) & "</span>D</td>"
                        _bookList += "       <td  width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidICDdesc"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("THname"), HtmlInputHidden).Value.Trim) & "</td>"
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidSurdate"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td nowrap width='1%' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidSurgon"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td  width='1%' title='" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidSurgery"), HtmlInputHidden).Value.Trim) + "' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidSurgery"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "       <td  width='1%' title='" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidAneasthesia"), HtmlInputHidden).Value.Trim) + "' style='text-align:left;height:20px;'>" + HttpUtility.HtmlEncode(CType(.Items.Item(i).FindControl("hidAneasthesia"), HtmlInputHidden).Value.Trim) + "</td>"
                        _bookList += "</tr>"
                    End If
                Next
            End With
            If _isselect = False Then
                _genFn.RunScript(Me, "ShowError('Warning','Select a booking');", True)
                ' The focus target is the client id of the first row's checkbox.
                hidFocus.Value = "#ContentPlaceHolder1_rptBookingList_chkRoWSelect_0"
                Exit Sub
            End If
            _bookList += "</tbody> "
            _bookList += "</table>"
            _bookList += "</div>"

            _FileData = _FileData.Replace("[BookList]", _bookList)
            ' Mail mode fills the greeting and note text. If SendMail returns False the Throw
            ' sends control to the handler, so the success message and the dialog close run only
            ' after a successful send.
            If processType = "M" Then
                _FileData = _FileData.Replace("[Dear]", "Dear")
                _FileData = _FileData.Replace("[please]", "Please check given theatre booking list for your reference.")
                _FileData = _FileData.Replace("[ThankYou]", "Thanking You,")
                _FileData = _FileData.Replace("[note]", "Please Note")
                _FileData = _FileData.Replace("[cmnt]", "1. Add this email id to your address book to avoid result going to spam folder.")
                If _genFn.SendMail(hidEmail.Value.Trim, "Theatre Booking List", _FileData, "", "") = False Then
                    Throw New Exception("Error, Mail not send")
                End If
                _genFn.RunScript(Me, "ShowError('Info','Mail has been sent');", True)
                _genFn.RunScript(Me, "$('#MailDiv').dialog('close');", True)
            ElseIf processType = "P" Then
                ' Print mode blanks the mail-only text and sends the selected keys to printIt in
                ' the browser.
                _FileData = _FileData.Replace("[Dear]", "")
                _FileData = _FileData.Replace("[please]", "")
                _FileData = _FileData.Replace("[ThankYou]", "")
                _FileData = _FileData.Replace("[note]", "")
                _FileData = _FileData.Replace("[cmnt]", "")
                _genFn.RunScript(Me, "printIt('" + HttpUtility.JavaScriptStringEncode(_selectedRow) + "');", True)
            End If
            ' The ticks are cleared only on success; on failure the catch skips this, so the
            ' user's selection stays.
            _genFn.RunScript(Me, "$('.chkmailClass').find('input[type = checkbox]').prop('checked', '');", True)
            _genFn.RunScript(Me, "$('.SelAll').find('input[type = checkbox]').prop('checked', '');", True)
        Catch ex As Exception
            _genFn.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            If processType = "M" Then
                _genFn.RunScript(Me, "ShowError('Error','Failed to send mail');", True)
            ElseIf processType = "P" Then
                _genFn.RunScript(Me, "ShowError('Error','Failed to print');", True)
            End If
        End Try
    End Sub

    Protected Sub btnMail_ServerClick(sender As Object, e As EventArgs) Handles btnMail.ServerClick
        ' "M" selects the mail path in prepareMail.
        prepareMail("M")
    End Sub

    Protected Sub btnPrint_ServerClick(sender As Object, e As EventArgs) Handles btnPrint.ServerClick
        ' "P" selects the print path in prepareMail.
        prepareMail("P")
    End Sub

    Protected Sub btnRefreshs_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshs.ServerClick
        ' Rebinds with no search filter, but it still uses the current hidden dates and any tile
        ' filter in hidfilter.
        Call FillRepeater()
    End Sub
End Class
