Namespace BackOfficeSettingSQL

    ''' <summary>
    ''' Shared helpers for the report forms: fixed row colors, the export character set and the date
    ''' combos.
    ''' </summary>
    Public Class BackOfficeSettingWebUtil
        Public Shared Function GrayBGColor() As String
            Return "#EEEEEE"
        End Function

        Public Shared Function AdminBGColor() As String
            Return "#C6D6EA"
        End Function

        '--- Character set of the files exported to Excel: appSetting ExportCharSet of Web.config
        Public Shared Function GetExportCharSetWhenExportToExcel() As String
            ' The AppSettings indexer returns Nothing when ExportCharSet is not set.
            Return ConfigurationManager.AppSettings("ExportCharSet")
        End Function

        '--- Date combos: the value is the number that New Date takes, the text is written in the language's culture
        Public Shared Sub SetDisplayDayCombo(ByVal cboDay As DropDownList, ByVal dtLangDefault As DataTable, ByVal langID As Integer, ByVal cultureString As String)
            Dim invc As New CultureInfo(cultureString)
            ' The day combo always lists 1 to 31 whatever the month, so a day such as 31 February
            ' can be chosen and must be checked by the caller.
            FillDateCombo(cboDay, 1, 31, Today.Day, Function(intDay) intDay.ToString(invc))
        End Sub

        Public Shared Sub SetDisplayMonthCombo(ByVal cboMonth As DropDownList, ByVal dtLangDefault As DataTable, ByVal langID As Integer, ByVal cultureString As String)
            Dim invc As New CultureInfo(cultureString)
            ' Month names follow the culture, while the values stay 1 to 12.
            FillDateCombo(cboMonth, 1, 12, Today.Month, Function(intMonth) invc.DateTimeFormat.GetMonthName(intMonth))
        End Sub

        '--- The last ten years and this one
        Public Shared Sub SetDisplayYearCombo(ByVal cboYear As DropDownList, ByVal dtLangDefault As DataTable, ByVal langID As Integer, ByVal cultureString As String)
            Dim invc As New CultureInfo(cultureString)
            ' The value stays the Gregorian year, but the text is formatted in the culture's
            ' calendar and can differ; under th-TH it is 543 higher.
            FillDateCombo(cboYear, Today.Year - 10, Today.Year, Today.Year, Function(intYear) New Date(intYear, 1, 1).ToString("yyyy", invc))
        End Sub

        Private Shared Sub FillDateCombo(ByVal cboDate As DropDownList, ByVal fromValue As Integer, ByVal toValue As Integer, ByVal selValue As Integer, ByVal getText As Func(Of Integer, String))
            Dim intLoop As Integer
            ' Clearing first lets the combo be filled again without doubling its items.
            cboDate.Items.Clear()
            For intLoop = fromValue To toValue
                cboDate.Items.Add(New ListItem(getText(intLoop), CStr(intLoop)))
            Next
            ' Today's day, month and year always lie inside the ranges filled above, so the
            ' selection always has an item.
            cboDate.SelectedValue = CStr(selValue)
        End Sub
    End Class

    Public Class ReportShareSQL
        Public Shared Function BackOfficeReport_IsDisplayShopByMasterShop(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As Boolean
            Dim dtSetting As DataTable = objDB.List("SELECT SettingValue FROM BackOfficeSetting WHERE SettingName = @SettingName", objCnn,
                                                    New MySqlParameter("@SettingName", "DisplayShopByMasterShop"))
            ' A missing setting row, or any value other than exactly "1", means false. Only the
            ' first row is read.
            Return dtSetting.Rows.Count > 0 AndAlso CStr(dtSetting.Rows(0)("SettingValue")) = "1"
        End Function

        '--- Front functions whose use is kept in a member's code history (activating, renewing)
        Public Shared Function GetFrontFunctionForHistoryMemberCode(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
            ' The ID order sets the order of the history-type check list.
            Return objDB.List("SELECT FrontFunctionID, Description, Description_TH FROM FrontFunction WHERE IsMemberCodeHistory = 1 ORDER BY FrontFunctionID", objCnn)
        End Function
    End Class

End Namespace
