Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web

Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports BackOfficeClass.Configuration
Imports BackOfficeSettingSQL
Imports BackOfficeSettingSQL.BackOfficeSettingWebUtil
Imports POSDBSQLFront
Imports POSBackOfficeReport.BackOfficeReport
Imports POSBackOfficeReport

Partial Class Members_Member_HistoryOfChangeCode
    Inherits System.Web.UI.Page


    '************************General*****************************************
    Dim objDB As New CDBUtil
    ''' <summary>
    ''' Replaced on every request by the connection that Page_Load opens, shared by all loaders and
    ''' handlers below, and closed in Page_Unload.
    ''' </summary>
    Dim objCnn As New MySqlConnection  '--- create obj. to connect POS database
    ''' <summary>
    ''' displayInvc formats dates shown to the user in the session language; invc holds the
    ''' invariant culture and is used for the export file name.
    ''' </summary>
    Dim invc, displayInvc As Globalization.CultureInfo
    Dim strCultureString As String
    Dim langID As Integer

    Dim getProp As New BackOfficeClass.Configuration.CPreferences
    Dim getInfo As New CCategory
    Dim Util As New UtilityFunction
    Dim dtLangDefault As DataTable

    Dim dtLangData As DataTable
    ''' <summary>
    ''' This default only holds until SetLangaugeDataTable overwrites it with "lang" plus the
    ''' session LangID.
    ''' </summary>
    Dim strLangColumnName As String = "Lang2"
    ''' <summary>
    ''' Used by cmdDisplayReport_Click for the culture string and for the full date-time format of
    ''' the creation stamp.
    ''' </summary>
    Dim FormatObject As New FormatClass


    ''' <summary>
    ''' Runs on every request, including postbacks, because the connection and language tables must
    ''' be rebuilt before any button handler uses them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'check user access right

        If (Page.User.Identity.IsAuthenticated And Session("Member_HistoryOfChangeCode")) Or ConfigurationManager.AppSettings("ForTestData") = "1" Then
            ' Any exception during setup shows its full text in errorMsg instead of the page
            ' failing.
            Try
                ' In test mode the staff role is forced to 1, so the shop and master-shop lists
                ' later load with that role.
                If ConfigurationManager.AppSettings("ForTestData") = 1 Then
                    Session("StaffRole") = 1
                End If

                ' Defaults the language to 1 so the CInt below and the column name built from it
                ' always have a value.
                If Session("LangID") Is Nothing Then
                    Session("LangID") = 1
                End If

                ' Every database call below depends on this connection, so it must be opened
                ' before the culture and list lookups.
                objCnn = objDB.EstablishConnection()

                langID = CInt(Session("LangID"))
                ' The culture name comes from the database for the session language and drives the
                ' month names in the report header.
                strCultureString = POSDBSQLFront.POSUtilSQL.GetCultureStringFromLanguage(objDB, objCnn, langID)
                displayInvc = New Globalization.CultureInfo(strCultureString)
                invc = Globalization.CultureInfo.InvariantCulture
                ' Row 2 of this table supplies the label that precedes the report creation time in
                ' cmdDisplayReport_Click.
                dtLangDefault = getProp.GetLangData(999, 2, -1, Request)
                SetLangaugeDataTable()

                ' Controls are filled only on the first GET; on postback the viewstate keeps the
                ' user's choices.
                If Not Page.IsPostBack Then
                    SetTextInLabel()
                    InitialDateCombo()
                    InitialLoadMasterShopIntoCombo()
                    InitialFrontFunctionDescriptionAndMemberGroup()

                    HeaderResult.InnerHtml = ""
                    CreateReportDate.InnerHtml = ""
                    ResultData.InnerHtml = ""
                    dvPrint.Visible = False

                    optMonthly.Checked = True

                    ' With no history types to choose from there is nothing to report, so the View
                    ' button is disabled.
                    If chklHistoryType.Items.Count = 0 Then
                        cmdDisplayReport.Enabled = False
                    Else
                        cmdDisplayReport.Enabled = True
                    End If


                End If


            Catch ex As Exception
                errorMsg.InnerHtml = ex.ToString
            End Try
        Else
            '----Unauthorized access
            showPage.Visible = False
            errorMsg.InnerHtml = "Access Denied"

        End If
    End Sub

    ''' <summary>
    ''' Closes the per-request connection opened in Page_Load.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Fills the day, month and year combos for the monthly, yearly and range modes with the same
    ''' language and culture, so the selected values can be turned directly into a Date.
    ''' </summary>
    Private Sub InitialDateCombo()
        SetDisplayMonthCombo(cboMonthlyMonth, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboMonthlyYear, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboYearlyYear, dtLangDefault, langID, strCultureString)

        SetDisplayDayCombo(cboRangeStartDay, dtLangDefault, langID, strCultureString)
        SetDisplayMonthCombo(cboRangeStartMonth, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboRangeStartYear, dtLangDefault, langID, strCultureString)

        SetDisplayDayCombo(cboRangeEndDay, dtLangDefault, langID, strCultureString)
        SetDisplayMonthCombo(cboRangeEndMonth, dtLangDefault, langID, strCultureString)
        SetDisplayYearCombo(cboRangeEndYear, dtLangDefault, langID, strCultureString)
    End Sub


#Region "Set Language File"
    ''' <summary>
    ''' Loads the page's text table from Language01.xml under the application root, passing the file
    ''' number as text, and sets the column name used for lookups (LangID 1 gives "lang1").
    ''' </summary>
    Private Sub SetLangaugeDataTable()
        Dim strTxtFilePath, strTxtFileName As String
        Dim strLangIndex As String
        Dim intLangFileNo As Integer

        strTxtFilePath = Request.PhysicalApplicationPath
        strTxtFileName = "Language01.xml"
        intLangFileNo = 209

        If Session("LangID") Is Nothing Then
            Session("LangID") = 1
        End If
        strLangIndex = "lang" & Session("LangID").ToString
        strLangColumnName = strLangIndex


        dtLangData = POSBackOfficeReport.BackOfficeReport.GetLanguageDataTable(strTxtFilePath, strTxtFileName, CStr(intLangFileNo), 1)

    End Sub

    ''' <summary>
    ''' Each lookup takes a row number and the language column, and its last argument is the text
    ''' the caller supplies for that row.
    ''' </summary>
    Private Sub SetTextInLabel()
        lblHeader.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 1, strLangColumnName, "History of Activate/ Renew Member")
        cmdDisplayReport.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 2, strLangColumnName, "View")
        cmdExportData.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 6, strLangColumnName, "Export To Excel")

        lblMemberGroup.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 3, strLangColumnName, "Member Group")
        lblSearchMemberCode.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 4, strLangColumnName, "Search Member Code")
    End Sub

#End Region

#Region "Shop Constant Data"
    ''' <summary>
    ''' Returns the chosen shop IDs and names as comma-space lists, for example shops 3 and 7 give
    ''' "3, 7". An empty selection yields the ID "-1", and the name stays empty.
    ''' </summary>
    Private Sub GetSelectShopIDAndName(ByRef selShopID As String, ByRef selShopName As String, ByRef bolSelAllShop As Boolean, ByRef bolSelMultipleShop As Boolean)
        Dim intLoop As Integer
        Dim intCount As Integer

        bolSelAllShop = False
        bolSelMultipleShop = False
        selShopID = ""
        selShopName = ""


        ' Single-combo mode: index 0 is the "All Shops" entry with value 0, so choosing it
        ' collects every real shop from index 1 onward and marks the selection as both all and
        ' multiple.
        If ShowShopInfoCombo.Visible = True Then    '--------Case Show Only One Select Shop For Non MasterShop
            If cboShopInfo.Items.Count > 0 Then
                If cboShopInfo.SelectedIndex = 0 Then
                    bolSelAllShop = True
                    bolSelMultipleShop = True
                    For intLoop = 1 To cboShopInfo.Items.Count - 1
                        selShopID = selShopID & cboShopInfo.Items(intLoop).Value & ", "
                        selShopName = selShopName & cboShopInfo.Items(intLoop).Text & ", "
                    Next
                Else
                    bolSelAllShop = False
                    selShopID = selShopID & cboShopInfo.SelectedItem.Value & ", "
                    selShopName = selShopName & cboShopInfo.SelectedItem.Text & ", "
                End If
            End If
        Else                                        '-------- Case Show Muliple Check Shop from MasterShop
            ' Multi-check mode: the all-shops flag comes only from the Select All checkbox, not
            ' from how many boxes are ticked.
            bolSelAllShop = chkSelectAllShop.Checked
            intCount = 0
            For intLoop = 0 To chklShopInfo.Items.Count - 1
                If chklShopInfo.Items(intLoop).Selected = True Then
                    selShopID = selShopID & chklShopInfo.Items(intLoop).Value & ", "
                    selShopName = selShopName & chklShopInfo.Items(intLoop).Text & ", "
                    intCount = intCount + 1
                End If
            Next

            ' The selection counts as multiple only when two or more shops are ticked.
            If intCount > 1 Then
                bolSelMultipleShop = True
            End If
        End If

        If selShopID <> "" Then
            ' Strips the trailing ", " added after the last entry, so "3, 7, " becomes "3, 7".
            selShopID = Mid(selShopID, 1, Len(selShopID) - 2)
        Else
            selShopID = "-1"
        End If

        If selShopName <> "" Then
            selShopName = Mid(selShopName, 1, Len(selShopName) - 2)
        End If

    End Sub

    ''' <summary>
    ''' Chooses between the two shop pickers: in master-shop mode the master-shop list and the shop
    ''' checkbox list are shown; otherwise only the single shop combo is shown. The shop list is
    ''' then filled for the current master-shop selection.
    ''' </summary>
    Private Sub InitialLoadMasterShopIntoCombo()
        If ReportShareSQL.BackOfficeReport_IsDisplayShopByMasterShop(objDB, objCnn) Then
            Dim dtMasterShop As DataTable
            Dim intLoop As Integer
            Dim prdLevelItem As ListItem

            dtMasterShop = getInfo.ListMasterShop(CInt(Session("StaffRole")), objCnn)

            chklMasterShop.Items.Clear()
            For intLoop = 0 To dtMasterShop.Rows.Count - 1
                prdLevelItem = New ListItem
                prdLevelItem.Text = dtMasterShop.Rows(intLoop).Item("ProductLevelName")
                prdLevelItem.Value = dtMasterShop.Rows(intLoop).Item("ProductLevelID")
                chklMasterShop.Items.Add(prdLevelItem)
            Next

            ' The master-shop picker is hidden when there is at most one master shop, since there
            ' is nothing to choose between.
            If chklMasterShop.Items.Count <= 1 Then
                ShowMasterShop.Visible = False
            Else
                ShowMasterShop.Visible = True
            End If

            ShowShopInfoList.Visible = True     'Always Show Multiple Select Shop
            ShowShopInfoCombo.Visible = False   'Never Show One Select Shop
            tdMasterShop.Visible = True
        Else
            chklMasterShop.Items.Clear()    'Always Clear Previous MasterShop

            ShowMasterShop.Visible = False      'Always Hide MasterShop Control

            ShowShopInfoList.Visible = False    'Always Hide Multiple Select Shop
            ShowShopInfoCombo.Visible = True    'Always Show One Select Shop
            tdMasterShop.Visible = False
        End If


        ' On first load no master shop is ticked yet, so this fills shops with the overload that
        ' takes no master-shop filter.
        LoadShopIntoCheckBoxList()
    End Sub

    ''' <summary>
    ''' Rebuilds both shop controls from the same rows. The combo gets an extra "All Shops" item
    ''' with value 0 at index 0, so its indices are one higher than the checkbox list's.
    ''' </summary>
    Private Sub LoadShopIntoCheckBoxList()
        Dim dtShop As DataTable
        Dim strMasterShopID As String = ""
        Dim intLoop As Integer
        Dim prdLevelItem As ListItem

        ' Builds a comma-space list of ticked master-shop IDs, trimmed of its trailing ", " when
        ' passed on.
        For intLoop = 0 To chklMasterShop.Items.Count - 1
            If chklMasterShop.Items(intLoop).Selected = True Then
                strMasterShopID = strMasterShopID & chklMasterShop.Items(intLoop).Value & ", "
            End If
        Next


        If strMasterShopID = "" Then
            dtShop = getInfo.GetProductLevelAccess(-999, CInt(Session("StaffRole")), objCnn)  ' no shop return
        Else
            dtShop = getInfo.GetProductLevelAccess(-999, CInt(Session("StaffRole")), Mid(strMasterShopID, 1, Len(strMasterShopID) - 2), objCnn)  ' no shop return
        End If

        ' Clearing both controls drops any shops the user had ticked before the master-shop
        ' selection changed.
        chklShopInfo.Items.Clear()
        cboShopInfo.Items.Clear()

        prdLevelItem = New ListItem
        prdLevelItem.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 5, strLangColumnName, "----- All Shops -----")
        prdLevelItem.Value = CStr(0)
        cboShopInfo.Items.Add(prdLevelItem)

        For intLoop = 0 To dtShop.Rows.Count - 1
            prdLevelItem = New ListItem
            prdLevelItem.Text = dtShop.Rows(intLoop).Item("ProductLevelName")
            prdLevelItem.Value = dtShop.Rows(intLoop).Item("ProductLevelID")
            chklShopInfo.Items.Add(prdLevelItem)

            ' A separate ListItem is created for the combo so that the two controls never share
            ' the same item object.
            prdLevelItem = New ListItem
            prdLevelItem.Text = dtShop.Rows(intLoop).Item("ProductLevelName")
            prdLevelItem.Value = dtShop.Rows(intLoop).Item("ProductLevelID")
            cboShopInfo.Items.Add(prdLevelItem)
        Next


        ' Resets the combo to "All Shops" after every reload.
        cboShopInfo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Changing the master-shop ticks refreshes the shop list to the shops under the ticked master
    ''' shops.
    ''' </summary>
    Protected Sub chklMasterShop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chklMasterShop.SelectedIndexChanged
        LoadShopIntoCheckBoxList()
    End Sub
#End Region

#Region "Constant Data Default"
    ''' <summary>
    ''' Fills the history-type checklist, the member group combo, the member code box and the
    ''' ordering combo that cmdDisplayReport_Click reads.
    ''' </summary>
    Private Sub InitialFrontFunctionDescriptionAndMemberGroup()
        Dim dtData As DataTable
        Dim intLoop As Integer
        Dim itemLoad As ListItem


        dtData = ReportShareSQL.GetFrontFunctionForHistoryMemberCode(objDB, objCnn)

        chklHistoryType.Items.Clear()
        For intLoop = 0 To dtData.Rows.Count - 1
            itemLoad = New ListItem

            ' Language 1 uses the Description column; every other language uses Description_TH.
            If Session("LangID") = 1 Then
                itemLoad.Text = dtData.Rows(intLoop).Item("Description")
            Else
                itemLoad.Text = dtData.Rows(intLoop).Item("Description_TH")
            End If

            itemLoad.Value = dtData.Rows(intLoop).Item("FrontFunctionID")
            ' Every history type starts ticked, so the default report covers all types.
            itemLoad.Selected = True
            chklHistoryType.Items.Add(itemLoad)
        Next


        '===============================  Member Group
        dtData = POSMemberStaff.ListMemberGroup(objDB, objCnn)
        cboMemberGroup.Items.Clear()

        ' Value 0 marks "All Member Group" and is passed to the report as the group ID.
        itemLoad = New ListItem
        itemLoad.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 7, strLangColumnName, "---- All Member Group ----")
        itemLoad.Value = CStr(0)
        cboMemberGroup.Items.Add(itemLoad)

        For intLoop = 0 To dtData.Rows.Count - 1
            itemLoad = New ListItem

            itemLoad.Text = dtData.Rows(intLoop).Item("MemberGroupName")

            itemLoad.Value = dtData.Rows(intLoop).Item("MemberGroupID")

            cboMemberGroup.Items.Add(itemLoad)
        Next


        '==================================== Member Code
        txtSearchMemberCode.Text = ""


        '===================================Oredering Item =========================================
        cboOrderingType.Items.Clear()

        ' Ordering values are 1 for by member and 2 for by shop; cmdDisplayReport_Click passes the
        ' selected value as an integer.
        itemLoad = New ListItem
        itemLoad.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 8, strLangColumnName, "Order by Member")
        itemLoad.Value = CStr(1)
        cboOrderingType.Items.Add(itemLoad)


        itemLoad = New ListItem
        itemLoad.Text = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 9, strLangColumnName, "Order by Shop")
        itemLoad.Value = CStr(2)
        cboOrderingType.Items.Add(itemLoad)


    End Sub
#End Region

#Region "Handle Display & Export Button"
    ''' <summary>
    ''' Collects the shop, date range, history types, member group, member code and ordering, and
    ''' renders the report HTML. It also keeps a full copy in Session("ReportResult") for the Excel
    ''' export.
    ''' </summary>
    Protected Sub cmdDisplayReport_Click(sender As Object, e As EventArgs) Handles cmdDisplayReport.Click
        Dim StrScriptString As String
        Dim strReportHeader As String
        Dim dtmFromDate, dtmToDate As DateTime
        Dim dtmCreateDate As DateTime

        Dim strLanguage As String
        Dim strLangIndex As String
        Dim intLoop As Integer
        Dim strHisteryTypeList As String
        Dim intOrderingType As Integer
        Dim selMemberGroupID As Integer
        Dim strMemberCode As String
        Dim utilFormat As New UtilityFunction
        Dim dtCultureSetting As DataTable
        ' This local culture hides the field of the same name inside this handler only; the field
        ' keeps the invariant culture.
        Dim invc As System.Globalization.CultureInfo

        '======================================CultureInfo
        dtCultureSetting = utilFormat.FormatParam(FormatObject, langID, objCnn)

        invc = New System.Globalization.CultureInfo(FormatObject.CultureString)
        '====================================================


        Session("ReportResult") = ""


        '------------------------- Get Shop ID ----------------------------------
        Dim strSelShopID As String
        Dim strSelShopName As String
        Dim bolAllShopBolMulti As Boolean
        Dim bolMultiShop As Boolean

        strSelShopID = ""
        strSelShopName = ""
        GetSelectShopIDAndName(strSelShopID, strSelShopName, bolAllShopBolMulti, bolMultiShop)
        '\\------------------------------------------------------------------------------

        strReportHeader = POSBackOfficeReport.BackOfficeReport.GetLanguageText(dtLangData, 10, strLangColumnName, "History Of Activate/ Renew Member")
        ' The shop names are added to the header only when the all-shops flag is false.
        If bolAllShopBolMulti = False Then
            strReportHeader = strReportHeader & " : " & strSelShopName
        End If




        '============================================================
        If Not Request.QueryString("fromDate") Is Nothing And Not Request.QueryString("todate") Is Nothing Then
            dtmFromDate = CDate(Request.QueryString("fromdate"))
            dtmToDate = CDate(Request.QueryString("toDate"))
            strReportHeader = strReportHeader & "(" & dtmFromDate.ToString("dd MMMM yyyy", displayInvc) & "-" & dtmToDate.ToString("dd MMMM yyyy", displayInvc) & ")"
            ' The end date is made exclusive by moving it one day on, so a range ending on day 10
            ' queries up to the start of day 11.
            dtmToDate = dtmToDate.AddDays(1)
        Else
            If optMonthly.Checked Then                              '================Monthly
                Try
                    ' An impossible combination makes the Date constructor throw; the handler then
                    ' reports the error and exits with Session("ReportResult") already blank.
                    dtmFromDate = New Date(CInt(cboMonthlyYear.SelectedValue), CInt(cboMonthlyMonth.SelectedValue), 1)
                Catch ex As Exception
                    cboMonthlyMonth.Focus()
                    errorMsg.InnerHtml = "Invalid Select Date"
                    Exit Sub
                End Try
                ' Monthly mode runs from day 1 of the chosen month to day 1 of the next month,
                ' with that end excluded.
                dtmToDate = dtmFromDate.AddMonths(1)

                strReportHeader = strReportHeader & "(" & dtmFromDate.ToString("MMMM yyyy", displayInvc) & ")"
            ElseIf optYearLy.Checked Then                           '==============Yearly
                Try
                    dtmFromDate = New Date(CInt(cboYearlyYear.SelectedValue), 1, 1)
                Catch ex As Exception
                    cboYearlyYear.Focus()
                    errorMsg.InnerHtml = "Invalid Select Date"
                    Exit Sub
                End Try

                ' Yearly mode runs from 1 January of the chosen year to 1 January of the following
                ' year.
                dtmToDate = dtmFromDate.AddYears(1)
                strReportHeader = strReportHeader & "(" & dtmFromDate.ToString("yyyy", displayInvc) & ")"
            Else                                                    '================ Range  
                '-----------------------------------------------------------------------------------Check Valid Range Date
                Try
                    ' The start day, month and year combos are checked separately from the end
                    ' ones so focus moves to the part that failed.
                    dtmFromDate = New Date(CInt(cboRangeStartYear.SelectedValue), CInt(cboRangeStartMonth.SelectedValue), CInt(cboRangeStartDay.SelectedValue))
                Catch ex As Exception
                    cboRangeStartDay.Focus()
                    errorMsg.InnerHtml = "Invalid Select Date"
                    Exit Sub
                End Try

                Try
                    dtmToDate = New Date(CInt(cboRangeEndYear.SelectedValue), CInt(cboRangeEndMonth.SelectedValue), CInt(cboRangeEndDay.SelectedValue))
                Catch ex As Exception
                    cboRangeEndDay.Focus()
                    errorMsg.InnerHtml = "Invalid Select Date"
                    Exit Sub
                End Try

                '------------------------------------------------------------------------------------
                strReportHeader = strReportHeader & "(" & dtmFromDate.ToString("dd MMMM yyyy", displayInvc) & "-" & dtmToDate.ToString("dd MMMM yyyy", displayInvc) & ")"
                ' The header is built before this step so it shows the inclusive last day the user
                ' picked.
                dtmToDate = dtmToDate.AddDays(1)
            End If
        End If


        strHisteryTypeList = ""

        ' Ticked history types become a comma-space list such as "10, 12"; with none ticked an
        ' empty string is passed to the report.
        For intLoop = 0 To chklHistoryType.Items.Count - 1
            If chklHistoryType.Items(intLoop).Selected Then
                strHisteryTypeList = strHisteryTypeList & chklHistoryType.Items(intLoop).Value & ", "
            End If
        Next

        If strHisteryTypeList = "" Then
            strHisteryTypeList = ""
        Else
            strHisteryTypeList = Mid(strHisteryTypeList, 1, Len(strHisteryTypeList) - 2)
        End If


        ' The combos always hold numeric values from the loaders above, so these conversions match
        ' the integers the report expects.
        intOrderingType = CInt(cboOrderingType.SelectedValue)
        selMemberGroupID = CInt(cboMemberGroup.SelectedValue)
        strMemberCode = Trim(txtSearchMemberCode.Text)


        HeaderResult.InnerHtml = strReportHeader
        '=============================Get Report Query and Display Report
        Dim report As New POSBackOfficeReport.BackOfficeReport
        ' The language path passed to the report is derived from the application's physical root.
        strLanguage = Util.GetLangPath(Request.PhysicalApplicationPath)

        StrScriptString = ""

        ' The report method returns finished HTML for the chosen filters, and that HTML goes
        ' straight into the result area.
        ResultData.InnerHtml = report.Member_HistoryOfChangeMemberCodeReport(objCnn,
                                                                             GrayBGColor(),
                                                                             AdminBGColor(),
                                                                             CInt(Session("LangID")),
                                                                             dtmFromDate,
                                                                             dtmToDate,
                                                                             selMemberGroupID,
                                                                             strMemberCode,
                                                                             strSelShopID,
                                                                             strHisteryTypeList,
                                                                             intOrderingType,
                                                                             strLanguage, CStr(Session("StaffRole")))


        strLangIndex = "lang" & Session("LangID").ToString
        ' The creation stamp uses the database server's clock rather than the web server's.
        dtmCreateDate = POSUtilSQL.GetServerCurrentDateTime(objDB, objCnn)
        ' The label comes from row 2 of the default language table in the session's language
        ' column, followed by the server time in the full date-time format for the display
        ' culture.
        CreateReportDate.InnerHtml = dtLangDefault.Rows(2)(strLangIndex) & " " & dtmCreateDate.ToString(FormatObject.FullDateTimeFormat, displayInvc)

        ' Header, creation stamp and result are joined into one HTML table so the export produces
        ' the same content as the screen.
        Session("ReportResult") = "<table><tr><td align=""center"">" & HeaderResult.InnerHtml & "</td></tr>" _
        & "<tr><td align=""right"">" & CreateReportDate.InnerHtml & "</td></tr>" _
        & "<tr><td>" & ResultData.InnerHtml & "</td></tr></table>"

        ' The print area is shown only after a report has been built.
        dvPrint.Visible = True
    End Sub

    ''' <summary>
    ''' Exports whatever the last View stored in Session("ReportResult"); without an earlier
    ''' successful View this is empty.
    ''' </summary>
    Protected Sub cmdExportData_Click(sender As Object, e As EventArgs) Handles cmdExportData.Click
        '===========================================
        Dim strFileName As String = "HistoryOfReNewActivateMember" & Date.Now.ToString("yyyyMMdd_HHmmss", invc) & ".xls"
        Dim strStyleSheet As String
        Dim strEncoderType As String

        ' Takes the upper-cased folder of the requested page, removes a LINKOTHERSYSTEMREPORTS\
        ' segment so pages in that folder point to the parent, then appends StyleSheet\admin.css.
        strStyleSheet = Replace(UCase(System.IO.Path.GetDirectoryName(Request.ServerVariables("PATH_TRANSLATED")) & "\"), UCase("LinkOtherSystemReports\"), "") & "StyleSheet\admin.css"
        ' The character set for the Excel file comes from the back-office export setting.
        strEncoderType = BackOfficeSettingSQL.BackOfficeSettingWebUtil.GetExportCharSetWhenExportToExcel()

        Util.ExportData(CStr(Session("ReportResult")), strFileName, strStyleSheet, strEncoderType, -1)


    End Sub

#End Region

End Class
