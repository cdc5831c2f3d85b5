Namespace POSBackOfficeReport

    ''' <summary>
    ''' Builds the member-code history report as one HTML table string, with header texts from
    ''' section 999 of the language file and cell values from the database.
    ''' </summary>
    Public Class BackOfficeReport

#Region "Language Text"
        '--- Texts of file fileNo in the language file: the rows <Text FileNo TextID lang1 lang2 ...> of that file.
        '--- fileType 1: an XML language file (the only kind kept here)
        Public Shared Function GetLanguageDataTable(ByVal filePath As String, ByVal fileName As String, ByVal fileNo As String, ByVal fileType As Integer) As DataTable
            Dim dsLang As New DataSet
            Dim dtLangData As DataTable
            Dim drText As DataRow

            ' ReadXml loads the whole file on every call, so each report pays for one full read.
            ' Clone copies only the schema, so the imported rows keep the columns of the Text
            ' table.
            dsLang.ReadXml(System.IO.Path.Combine(filePath, fileName))
            dtLangData = dsLang.Tables("Text").Clone()
            For Each drText In dsLang.Tables("Text").Rows
                ' FileNo is compared as a string. A fileNo of "999" does not match a row written
                ' as "0999".
                If CStr(drText("FileNo")) = fileNo Then dtLangData.ImportRow(drText)
            Next
            Return dtLangData
        End Function

        '--- Text textID in the column of a language, or defaultText where there is none
        Public Shared Function GetLanguageText(ByVal dtLangData As DataTable, ByVal textID As Integer, ByVal columnName As String, ByVal defaultText As String) As String
            Dim drText As DataRow

            ' A language column the file lacks, such as lang3 in a file with only lang1 and lang2,
            ' goes straight to defaultText.
            If dtLangData.Columns.Contains(columnName) Then
                For Each drText In dtLangData.Rows
                    ' The first row with this TextID and a non-null text wins. A row whose text is
                    ' DBNull is passed over, so a later row with the same TextID can still supply
                    ' it.
                    If CInt(drText("TextID")) = textID AndAlso Not IsDBNull(drText(columnName)) Then Return CStr(drText(columnName))
                Next
            End If
            Return defaultText
        End Function
#End Region

        '--- History of activated and renewed member codes from fromDate up to toDate (not included), at the shops of the
        '--- comma list shopIDs, of the front functions of the comma list historyTypeIDs, of the member group (0: all)
        '--- and of the member codes that hold memberCode ("": all); orderingType 1 by member, 2 by shop
        Public Function Member_HistoryOfChangeMemberCodeReport(ByVal objCnn As MySqlConnection, ByVal grayColor As String, ByVal adminColor As String,
                                                               ByVal langID As Integer, ByVal fromDate As DateTime, ByVal toDate As DateTime,
                                                               ByVal memberGroupID As Integer, ByVal memberCode As String, ByVal shopIDs As String,
                                                               ByVal historyTypeIDs As String, ByVal orderingType As Integer,
                                                               ByVal langPath As String, ByVal staffRole As String) As String
            Dim strSQL As String
            Dim dtHistory, dtLangDefault As DataTable
            Dim FormatObject As New FormatClass
            Dim invc As CultureInfo
            ' langID 2 gives "lang2", the column GetLanguageText reads for each header.
            Dim strLangColumn As String = "lang" & langID
            ' Only langID 1 takes Description. Every other language shows Description_TH.
            Dim strTypeColumn As String = If(langID = 1, "Description", "Description_TH")
            Dim sbReport As New System.Text.StringBuilder
            Dim intLoop As Integer

            ' toDate is exclusive. Spaces are stripped so "9011, 9012" still matches through
            ' FIND_IN_SET. An empty shop or type list matches no row. MemberGroupID 0 and an empty
            ' memberCode switch their filters off, and the code matches anywhere in MemberCode.
            ' The INNER JOINs drop history whose shop or front function has no row. The LEFT JOIN
            ' keeps members without a group, whose group name comes back NULL.
            strSQL = "SELECT h.HistoryDateTime, p.ProductLevelName, m.MemberCode, m.MemberName, g.MemberGroupName, f.Description, f.Description_TH" &
                " FROM MemberCodeHistory h INNER JOIN Members m ON m.MemberID = h.MemberID" &
                " INNER JOIN ProductLevel p ON p.ProductLevelID = h.ShopID" &
                " INNER JOIN FrontFunction f ON f.FrontFunctionID = h.FrontFunctionID" &
                " LEFT JOIN MemberGroup g ON g.MemberGroupID = m.MemberGroupID" &
                " WHERE h.HistoryDateTime >= @FromDate AND h.HistoryDateTime < @ToDate" &
                " AND FIND_IN_SET(h.ShopID, REPLACE(@ShopIDs, ' ', '')) > 0" &
                " AND FIND_IN_SET(h.FrontFunctionID, REPLACE(@HistoryTypeIDs, ' ', '')) > 0" &
                " AND (@MemberGroupID = 0 OR m.MemberGroupID = @MemberGroupID)" &
                " AND (@MemberCode = '' OR m.MemberCode LIKE CONCAT('%', @MemberCode, '%'))"
            ' Any orderingType other than 2 sorts by member. HistoryDateTime as the second key
            ' keeps each member's or shop's entries in time order.
            If orderingType = 2 Then
                strSQL &= " ORDER BY p.ProductLevelName, h.HistoryDateTime"
            Else
                strSQL &= " ORDER BY m.MemberCode, h.HistoryDateTime"
            End If
            ' Every filter value goes in as a parameter, so none of them is spliced into the SQL
            ' text.
            dtHistory = New CDBUtil().List(strSQL, objCnn, New MySqlParameter("@FromDate", fromDate), New MySqlParameter("@ToDate", toDate),
                                           New MySqlParameter("@ShopIDs", shopIDs), New MySqlParameter("@HistoryTypeIDs", historyTypeIDs),
                                           New MySqlParameter("@MemberGroupID", memberGroupID), New MySqlParameter("@MemberCode", memberCode))

            ' FormatParam must run before the CultureInfo is built and before any date is
            ' formatted, because it fills CultureString and FullDateTimeFormat.
            Call New UtilityFunction().FormatParam(FormatObject, langID, objCnn)
            invc = New CultureInfo(FormatObject.CultureString)
            dtLangDefault = GetLanguageDataTable(langPath, "Language01.xml", "999", 1)

            ' Header texts use IDs 1, 2, 4, 5, 6 and 7 of section 999. Any ID missing for the
            ' language falls back to the English default.
            sbReport.Append("<table width=""100%"" border=""1"" cellspacing=""0"" cellpadding=""3""><tr bgcolor=""" & adminColor & """>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 1, strLangColumn, "Date") & "</th>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 2, strLangColumn, "Shop") & "</th>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 4, strLangColumn, "Member Code") & "</th>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 5, strLangColumn, "Member Name") & "</th>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 6, strLangColumn, "Member Group") & "</th>")
            sbReport.Append("<th>" & GetLanguageText(dtLangDefault, 7, strLangColumn, "History Type") & "</th></tr>")

            For intLoop = 0 To dtHistory.Rows.Count - 1
                With dtHistory.Rows(intLoop)
                    ' Rows with an odd index are shaded, so with three rows only the middle one is
                    ' gray.
                    sbReport.Append(If(intLoop Mod 2 = 1, "<tr bgcolor=""" & grayColor & """>", "<tr>"))
                    sbReport.Append("<td>" & CDate(.Item("HistoryDateTime")).ToString(FormatObject.FullDateTimeFormat, invc) & "</td>")
                    sbReport.Append("<td>" & HttpUtility.HtmlEncode(.Item("ProductLevelName")) & "</td>")
                    sbReport.Append("<td>" & HttpUtility.HtmlEncode(.Item("MemberCode")) & "</td>")
                    sbReport.Append("<td>" & HttpUtility.HtmlEncode(.Item("MemberName")) & "</td>")
                    ' ToString turns the DBNull of a member without a group into an empty cell.
                    sbReport.Append("<td>" & HttpUtility.HtmlEncode(.Item("MemberGroupName").ToString) & "</td>")
                    ' strTypeColumn picks the description language chosen above.
                    sbReport.Append("<td>" & HttpUtility.HtmlEncode(.Item(strTypeColumn)) & "</td></tr>")
                End With
            Next
            sbReport.Append("</table>")
            Return sbReport.ToString
        End Function

    End Class

End Namespace
