' Drives the served page as a browser does: keeps the session cookie and posts back the form's fields.
Public Class PageClient
    ''' <summary>
    ''' The PAGE_URL environment variable overrides the local default page.
    ''' </summary>
    Public Shared ReadOnly PageUrl As String = If(Environment.GetEnvironmentVariable("PAGE_URL"), "http://127.0.0.1:8080/Member_HistoryOfChangeCode.aspx")
    ''' <summary>
    ''' The cookie container carries the session cookie between requests, as a browser would.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Property Html As String
    Public Property Fields As New List(Of KeyValuePair(Of String, String))

    Public Sub Open()
        Load(client.GetAsync(PageUrl).Result)
    End Sub

    ' Posts the form back, as a click on the button when one is named
    Public Function Post(Optional button As String = Nothing, Optional query As String = "") As HttpResponseMessage
        ' ASP.NET knows which button was clicked from its name in the posted fields, so any value
        ' does.
        If button IsNot Nothing Then SetField(button, "x")
        Dim response = client.PostAsync(PageUrl & query, New FormUrlEncodedContent(Fields)).Result
        ' A spreadsheet response leaves Html and Fields as they were, so later posts resend the
        ' last page's form.
        If response.Content.Headers.ContentType.MediaType = "text/html" Then Load(response)
        Return response
    End Function

    ' Posts back as the script of a LinkButton or an AutoPostBack control does
    Public Function PostBack(target As String) As HttpResponseMessage
        SetField("__EVENTTARGET", target)
        SetField("__EVENTARGUMENT", "")
        Return Post()
    End Function

    Public Sub SetField(name As String, value As String)
        ' Each name keeps one value, moved to the end. Passing Nothing removes the field, which is
        ' how a box is unchecked.
        Fields.RemoveAll(Function(field) field.Key = name)
        If value IsNot Nothing Then Fields.Add(New KeyValuePair(Of String, String)(name, value))
    End Sub

    ' Checks or unchecks the box of a check list by its label
    Public Sub CheckItem(label As String, checked As Boolean)
        ' Relies on name coming before value in the rendered input, followed directly by its
        ' label. Group 1 is the field name and group 2 the posted value.
        Dim box = Regex.Match(Html, "name=""([^""]+)""[^>]*value=""([^""]*)"" /><label for=""[^""]+"">" & Regex.Escape(label) & "</label>")
        Assert.True(box.Success, "no box " & label)
        SetField(box.Groups(1).Value, If(checked, box.Groups(2).Value, Nothing))
    End Sub

    Public Function Div(id As String) As String
        ' The lazy match stops at the first closing div, so nested divs cut the text short. A
        ' missing id gives an empty string.
        Return Regex.Match(Html, "<div id=""" & id & """>(.*?)</div>", RegexOptions.Singleline).Groups(1).Value.Trim()
    End Function

    ' Texts of a check list's, or a combo's, items
    Public Function Items(id As String) As String()
        ' The backreference closes the same kind of tag that opened the list. Only select tags
        ' carry the name before the id.
        Dim list = Regex.Match(Html, "<(table|select) (name=""\w+"" )?id=""" & id & """.*?</\1>", RegexOptions.Singleline).Value
        ' Check lists label their boxes, and combos put their texts in options.
        Return Regex.Matches(list, "<(label for|option)[^>]*>([^<]*)<").Select(Function(item) WebUtility.HtmlDecode(item.Groups(2).Value)).ToArray()
    End Function

    ' The report's rows: cells of each row under the heading
    Public Function Rows() As String()()
        ' Only rows starting with a td cell count, so the th heading row is skipped.
        Return Regex.Matches(Div("ResultData"), "<tr[^>]*>(<td>.*?)</tr>").Select(
            Function(row) Regex.Matches(row.Groups(1).Value, "<td>(.*?)</td>").Select(Function(cell) cell.Groups(1).Value).ToArray()).ToArray()
    End Function

    Private Sub Load(response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        Fields = New List(Of KeyValuePair(Of String, String))
        For Each input As Match In Regex.Matches(Html, "<input([^>]*)>")
            Dim attrs = Regex.Matches(input.Groups(1).Value, "(\w+)=""([^""]*)""").ToDictionary(Function(a) a.Groups(1).Value, Function(a) WebUtility.HtmlDecode(a.Groups(2).Value))
            Dim type = If(attrs.ContainsKey("type"), attrs("type"), "text")
            ' Like a browser, this leaves out unnamed inputs, submit buttons and unchecked boxes
            ' or radios.
            If Not attrs.ContainsKey("name") OrElse type = "submit" OrElse ((type = "checkbox" OrElse type = "radio") AndAlso Not attrs.ContainsKey("checked")) Then Continue For
            ' A checked box without a value posts "on", and a text box without one posts an empty
            ' string.
            Fields.Add(New KeyValuePair(Of String, String)(attrs("name"), If(attrs.ContainsKey("value"), attrs("value"), If(type = "text", "", "on"))))
        Next
        For Each combo As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            ' The selected option counts, or else the first one, as a browser posts it. This
            ' depends on selected being rendered before value.
            Dim opt = Regex.Match(combo.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(combo.Groups(2).Value, "<option value=""([^""]*)""")
            If opt.Success Then Fields.Add(New KeyValuePair(Of String, String)(combo.Groups(1).Value, WebUtility.HtmlDecode(opt.Groups(1).Value)))
        Next
    End Sub
End Class
