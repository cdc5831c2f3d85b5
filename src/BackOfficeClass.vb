Namespace BackOfficeClass.Configuration

    Public Class CPreferences
        '--- The back office's texts of file fileNo in Language01.xml in the web root, in the file's order: a row a text
        '--- and a column a language, lang1 to lang<langCount>; textID -1 for every text of the file
        Public Function GetLangData(ByVal fileNo As Integer, ByVal langCount As Integer, ByVal textID As Integer, ByVal request As HttpRequest) As DataTable
            Dim dtLangData As DataTable = BackOfficeReport.GetLanguageDataTable(request.PhysicalApplicationPath, "Language01.xml", CStr(fileNo), 1)
            Dim intLang As Integer

            For intLang = 1 To langCount
                If Not dtLangData.Columns.Contains("lang" & intLang) Then dtLangData.Columns.Add("lang" & intLang)
            Next
            If textID <> -1 Then
                dtLangData.DefaultView.RowFilter = "TextID = '" & textID & "'"
                dtLangData = dtLangData.DefaultView.ToTable()
            End If
            Return dtLangData
        End Function
    End Class

End Namespace
