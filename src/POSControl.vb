Namespace POSMySQL.POSControl

    Public Class CDBUtil
        '--- Opens a connection to the POS database of the connection setting POSDB in Web.config
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSDB").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        '--- Runs a query whose values come as parameters and returns its rows
        Public Function List(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray sqlParams() As MySqlParameter) As DataTable
            Dim dtResult As New DataTable
            Dim objCmd As New MySqlCommand(strSQL, objCnn)
            objCmd.Parameters.AddRange(sqlParams)
            Using objAdapter As New MySqlDataAdapter(objCmd)
                objAdapter.Fill(dtResult)
            End Using
            Return dtResult
        End Function
    End Class

    Public Class CCategory
        '--- Shops that the staff role may see; productLevelID -999 for every such shop
        Public Function GetProductLevelAccess(ByVal productLevelID As Integer, ByVal staffRoleID As Integer, ByVal objCnn As MySqlConnection) As DataTable
            Return GetProductLevelAccess(productLevelID, staffRoleID, "", objCnn)
        End Function

        '--- The same, only under the master shops of the comma list masterShopIDs ("" for every master shop)
        Public Function GetProductLevelAccess(ByVal productLevelID As Integer, ByVal staffRoleID As Integer, ByVal masterShopIDs As String, ByVal objCnn As MySqlConnection) As DataTable
            Return ListAccess(0, productLevelID, staffRoleID, masterShopIDs, objCnn)
        End Function

        '--- Master shops that the staff role may see
        Public Function ListMasterShop(ByVal staffRoleID As Integer, ByVal objCnn As MySqlConnection) As DataTable
            Return ListAccess(1, -999, staffRoleID, "", objCnn)
        End Function

        Private Function ListAccess(ByVal isMasterShop As Integer, ByVal productLevelID As Integer, ByVal staffRoleID As Integer, ByVal masterShopIDs As String, ByVal objCnn As MySqlConnection) As DataTable
            Dim strSQL As String = "SELECT p.ProductLevelID, p.ProductLevelName FROM ProductLevel p" &
                " INNER JOIN StaffRoleAccess a ON a.ProductLevelID = p.ProductLevelID" &
                " WHERE a.StaffRoleID = @StaffRoleID AND p.IsMasterShop = @IsMasterShop" &
                " AND (@ProductLevelID = -999 OR p.ProductLevelID = @ProductLevelID)" &
                " AND (@MasterShopIDs = '' OR FIND_IN_SET(p.MasterShopID, REPLACE(@MasterShopIDs, ' ', '')) > 0)" &
                " ORDER BY p.ProductLevelName"
            Return New CDBUtil().List(strSQL, objCnn, New MySqlParameter("@StaffRoleID", staffRoleID),
                                      New MySqlParameter("@IsMasterShop", isMasterShop),
                                      New MySqlParameter("@ProductLevelID", productLevelID),
                                      New MySqlParameter("@MasterShopIDs", masterShopIDs))
        End Function
    End Class

    Public Class FormatClass
        Public Property CultureString As String
        Public Property FullDateTimeFormat As String
    End Class

    Public Class UtilityFunction
        '--- Fills FormatObject with the culture and formats of the language, and returns them
        Public Function FormatParam(ByVal FormatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection) As DataTable
            Dim dtFormat As DataTable = New CDBUtil().List("SELECT CultureString, FullDateTimeFormat FROM Language WHERE LangID = @LangID",
                                                           objCnn, New MySqlParameter("@LangID", langID))
            FormatObject.CultureString = CStr(dtFormat.Rows(0)("CultureString"))
            FormatObject.FullDateTimeFormat = CStr(dtFormat.Rows(0)("FullDateTimeFormat"))
            Return dtFormat
        End Function

        '--- The folder of the language files (Language01.xml): the web root
        Public Function GetLangPath(ByVal physicalApplicationPath As String) As String
            Return physicalApplicationPath
        End Function

        '--- Sends the HTML as a spreadsheet file named fileName in the character set charSet, with the rules of the
        '--- stylesheet where that file exists, and ends the response. exportOption -1: the HTML as it is.
        Public Sub ExportData(ByVal strHtml As String, ByVal fileName As String, ByVal styleSheetPath As String, ByVal charSet As String, ByVal exportOption As Integer)
            Dim response As HttpResponse = HttpContext.Current.Response
            Dim strStyle As String = ""

            If System.IO.File.Exists(styleSheetPath) Then
                strStyle = "<style type=""text/css"">" & System.IO.File.ReadAllText(styleSheetPath) & "</style>"
            End If

            response.Clear()
            response.ContentType = "application/vnd.ms-excel"
            response.Charset = charSet
            response.ContentEncoding = System.Text.Encoding.GetEncoding(charSet)
            response.AddHeader("Content-Disposition", "attachment; filename=" & fileName)
            response.Write("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=" & charSet & """>" &
                           strStyle & "</head><body>" & strHtml & "</body></html>")
            response.End()
        End Sub
    End Class

End Namespace
