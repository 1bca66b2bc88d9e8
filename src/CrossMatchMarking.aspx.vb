Imports System.Web
Imports System.Web.UI
Imports System.Web.Services
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core


Partial Class BloodBank_CrossMatchMarking
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level helper used by Page_Load and RptMarkingbags_ItemCommand. Most other handlers
    ''' declare their own local _gen, which hides this field inside them.
    ''' </summary>
    Private _gen As New GenFunction


    ''' <summary>
    ''' The session check runs on every request, postbacks included, before anything else. The
    ''' pending-request list is bound only on the first load, so later postbacks keep the repeater
    ''' state from view state.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        _gen.CheckSession()
        If Not Me.Page.IsPostBack Then
            Initailization()

            ' On first load, the dialog script is registered whenever hidReqNo has no non-blank
            ' text. Initailization may already have registered the same script when it found rows.
            If hidReqNo.Value.Trim.Length <= 0 Then
                _gen.RunScript(Me, "SetDialog();", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page method called from client script, returning a one-letter code. "E" means the session
    ''' has no UserCode. "S" means the cancel succeeded. "F" means the cancel returned False or
    ''' threw an exception, which is logged first.
    ''' </summary>
    <WebMethod()>
    Public Shared Function ConfirmCancel(Slno As String) As String
        Try
            Dim _bloodBankBLL As New BloodBankBLL()
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
                Return "E"
            End If
            If _bloodBankBLL.CancelMrkedCrossMatchBag(Slno) Then
                Return "S"
            Else
                Return "F"
            End If
        Catch ex As Exception
            Dim _gen As New GenFunction()
            _gen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
        ' Every path inside the Try returns, so this line runs only after an exception has been
        ' caught and logged.
        Return "F"

    End Function

#Region "Initialization"

    ''' <summary>
    ''' Lists all pending blood requests for the session's HoCode, with empty request and filter
    ''' arguments. With rows, the dialog script is queued so the list is shown. With none, the
    ''' repeater is cleared and a warning is shown. Failures are logged and reported as an error
    ''' message.
    ''' </summary>
    Public Sub Initailization()
        Dim _gen As New GenFunction
        Try
            Dim _bloodBankBLL As New BloodBankBLL
            Dim _dt As DataTable = _bloodBankBLL.GetMiddleDataBloodRequests("", Trim(Session("HoCode")), "")
            If _dt.Rows.Count > 0 Then
                ' The added SLNO column is placed first, but no values are set here, so every
                ' existing row holds DBNull in it.
                _dt.Columns.Add("SLNO").SetOrdinal(0)
                rptBloodBagStock.DataSource = _dt
                rptBloodBagStock.DataBind()
                _gen.RunScript(Me, "SetDialog();", True)

            Else
                rptBloodBagStock.DataSource = Nothing
                rptBloodBagStock.DataBind()
                _gen.RunScript(Me, "ShowError('Warning','No pending requests found ');", True)

            End If

        Catch ex As Exception
            _gen.RunScript(Me, "ShowError('Error','Error on initializing ');", True)
            _gen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the active tab from the "tabtoshow" request value. "second" activates LiTwo and
    ''' tab_grid_contents, "first" activates LiOne and tab_5_contents, and any other value, or none,
    ''' changes nothing.
    ''' </summary>
    Public Sub InitializeContents()
        Try
            If Request("tabtoshow") = "second" Then
                RunScript("$('#LiOne').removeClass('active');$('#LiTwo').addClass('active');", True)
                RunScript("$('#tab_5_contents').removeClass('tab_contents_active');$('#tab_grid_contents').addClass('tab_contents_active');", True)
            ElseIf Request("tabtoshow") = "first" Then
                RunScript("$('#LiTwo').removeClass('active');$('#LiOne').addClass('active');", True)
                RunScript("$('#tab_grid_contents').removeClass('tab_contents_active');$('#tab_5_contents').addClass('tab_contents_active');", True)
            End If
        Catch ex As Exception
            Dim _gen As New GenFunction()
            _gen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped in a jQuery document-ready callback. The
    ''' final True passed to RegisterClientScriptBlock is what emits the script tags. The key joins
    ''' a timestamp to the second with Rnd(1500). Two calls within the same second differ only by
    ''' that random suffix, which keeps the second block from being dropped as a duplicate key.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.[GetType](), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

#End Region

#Region "LoadContent"


    ''' <summary>
    ''' The CommandArgument is expected as "request?component". For example, "R12?PC" gives
    ''' key(0)="R12" and a filter of " and C.BC_CODE='PC' ". An argument without "?" makes key(1)
    ''' throw, which ends in the "Failed to open request" message.
    ''' </summary>
    Protected Sub rptBloodBagStock_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptBloodBagStock.ItemCommand
        Dim _gen As New GenFunction
        Try

            If e.CommandName = "EditItem" Then
                Dim _bloodBankBLL As New BloodBankBLL
                Dim key() = e.CommandArgument.ToString.Trim.Split("?"c)
                Dim dt As DataTable = _bloodBankBLL.GetMiddleDataBloodRequests(key(0).Trim, Session("HoCode"), " and C.BC_CODE='" + key(1).Trim.Replace("'", "''") + "' ")
                If dt.Rows.Count > 0 Then
                    ' "-nbsp-" markers become a non-breaking space, hyphen, non-breaking space,
                    ' and a space is added after each comma so long lists can wrap.
                    divcomp.InnerHtml = dt.Rows(0)("RequstedComponents").ToString().Replace("-nbsp-", "&nbsp;-&nbsp;").Replace(",", ", ")
                    divbagVolume.InnerHtml = dt.Rows(0)("BCN_DEFAULTBLOODVOLUME")
                    divgroup.InnerHtml = dt.Rows(0)("BLOODGROUP").ToString().Replace("-nbsp-", "&nbsp;-&nbsp;").Replace(",", ", ")
                    divExpirytype.InnerHtml = dt.Rows(0)("ExType")
                    divlimitDays.InnerHtml = dt.Rows(0)("BCN_EXPLIMIT")
                    ' These hidden fields carry the selected request across postbacks.
                    ' BtnMarkForCrossmatch refuses to save while hidReqNo is blank.
                    hidComponent.Value = dt.Rows(0)("BC_CODE")
                    hidReqNo.Value = dt.Rows(0)("RequestCode").ToString.Trim
                    hidGroup.Value = dt.Rows(0)("BLOODGROUP").ToString.Trim


                    ' Patient details are looked up by PatientID with single quotes doubled. Each
                    ' value is HTML-encoded before it is placed in InnerHtml, unlike the request
                    ' fields above.
                    Dim _patDetailDt As DataTable = _bloodBankBLL.getPatinetSearchInfo(" and P.pt_no='" & dt.Rows(0)("PatientID").ToString.Replace("'", "''") & "' ", Session("HoCode"))
                    txtPtno.Value = dt.Rows(0)("PatientID")
                    If _patDetailDt.Rows.Count > 0 Then
                        divadd.InnerHtml = Server.HtmlEncode(_patDetailDt.Rows(0)("ADDRESS"))
                        divName.InnerHtml = Server.HtmlEncode(_patDetailDt.Rows(0)("Salutation") & " " & _patDetailDt.Rows(0)("FIRSTNAME"))
                        divgender.InnerHtml = Server.HtmlEncode(_patDetailDt.Rows(0)("PTC_SEX") & "/" & _patDetailDt.Rows(0)("Age"))
                    End If

                    ' Refreshes the list of bags already marked for this patient.
                    LoadCrossmatchingData(dt.Rows(0)("PatientID"))
                End If
                ' Focus moves to the bag box even when the request lookup returned no rows.
                txtBloodBag.Focus()

            End If
        Catch ex As Exception
            _gen.RunScript(Me, "ShowError('Error','Failed to open request');", True)
            _gen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    Private Sub LoadCrossmatchingData(ByVal ptno As String)
        Dim _bloodBankBLL As New BloodBankBLL
        RptMarkingbags.DataSource = _bloodBankBLL.GetLoadCrossMatchMarking(ptno)
        RptMarkingbags.DataBind()
    End Sub

    Protected Sub BtnMarkForCrossmatch_ServerClick(sender As Object, e As System.EventArgs) Handles BtnMarkForCrossmatch.ServerClick
        Dim _gen As New GenFunction
        Try
            ' Both a selected bag number and visible bag text must be non-blank. The bag is
            ' checked before the request, so only one warning appears per click.
            If hidBagno.Value.Trim.Length <= 0 Or txtBloodBag.Value.Trim.Length <= 0 Then
                _gen.RunScript(Me, "ShowError('Warning','Please select any blood bag ');", True)
                txtBloodBag.Focus()
                Exit Sub
            End If
            If hidReqNo.Value.Trim.Length <= 0 Then
                _gen.RunScript(Me, "ShowError('Warning','Request not found');$('#btnViewpendingRequests').focus();", True)
                Exit Sub
            End If

            Dim _bloodBankBLL As New BloodBankBLL

            Dim _bbCrossMatchReservationDto As New BBCrossMatchReservationDto
            With _bbCrossMatchReservationDto
                .BrCode = hidReqNo.Value.Trim
                .BscBagNo = hidBagno.Value.Trim
                .PatientNo = txtPtno.Value.Trim
                .UserCode = Session("UserCode")
                .MHCode = Session("HoCode")
            End With
            ' Result codes handled here: "F" means failure and "A" means the bag is already linked
            ' to the patient. Any other value counts as success.
            Dim _result As Char = _bloodBankBLL.SaveCrossMatchMarking(_bbCrossMatchReservationDto, "S"c)
            If _result = "F" Then
                _gen.RunScript(Me, "ShowError('Error','Failed to save crossmatch marking ');", True)
                txtBloodBag.Focus()
            ElseIf _result = "A" Then
                _gen.RunScript(Me, "ShowError('Warning','Bag already added with this patient');", True)
                txtBloodBag.Focus()
            Else
                _gen.RunScript(Me, "ShowError('Info','Data saved ');", True)
                ' After a successful save, the marked-bag list is reloaded and both bag inputs are
                ' cleared so the next bag can be entered.
                LoadCrossmatchingData(txtPtno.Value.Trim)
                hidBagno.Value = ""
                txtBloodBag.Value = ""
            End If
        Catch ex As Exception
            _gen.RunScript(Me, "ShowError('Error','Failed to save crossmatch marking ');", True)
            _gen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The CommandArgument is split on ";". The first part is kept in HidCancelSlno for the client
    ''' side, and the second part is passed into the OpenCancel call inside single quotes. An
    ''' argument without ";" throws here, because this handler has no Try.
    ''' </summary>
    Protected Sub RptMarkingbags_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptMarkingbags.ItemCommand
        If e.CommandName = "EditItem" Then
            Dim keys() As String = e.CommandArgument.ToString().Split(";"c)
            HidCancelSlno.Value = keys(0)
            _gen.RunScript(Me, "OpenCancel('" + keys(1) + "');", True)

        End If
    End Sub

    ''' <summary>
    ''' Reloads the marked bags for whatever patient number is currently in txtPtno, even a blank
    ''' one.
    ''' </summary>
    Protected Sub BtnShow_ServerClick(sender As Object, e As System.EventArgs) Handles BtnShow.ServerClick
        LoadCrossmatchingData(txtPtno.Value.Trim)
    End Sub

#End Region


End Class
