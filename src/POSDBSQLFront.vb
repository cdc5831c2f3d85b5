Namespace POSDBSQLFront

    Public Class POSUtilSQL
        '--- Culture name (such as en-US) of the language
        Public Shared Function GetCultureStringFromLanguage(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal langID As Integer) As String
            ' Rows(0) assumes the language exists. An unknown LangID has no row and the indexing
            ' throws.
            Return CStr(objDB.List("SELECT CultureString FROM Language WHERE LangID = @LangID", objCnn,
                                   New MySqlParameter("@LangID", langID)).Rows(0)("CultureString"))
        End Function

        '--- Current date and time of the database server
        Public Shared Function GetServerCurrentDateTime(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DateTime
            ' NOW() reads the database server's clock and time zone, not the web server's.
            Return CDate(objDB.List("SELECT NOW() AS CurrentDateTime", objCnn).Rows(0)("CurrentDateTime"))
        End Function
    End Class

    Public Class POSMemberStaff
        Public Shared Function ListMemberGroup(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As DataTable
            ' Sorted by name for display in the member-group combo.
            Return objDB.List("SELECT MemberGroupID, MemberGroupName FROM MemberGroup ORDER BY MemberGroupName", objCnn)
        End Function
    End Class

End Namespace
