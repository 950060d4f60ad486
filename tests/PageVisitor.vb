''' <summary>
''' A visitor of the Dental Category master page as the host serves it (DENTAL_URL): keeps its
''' session cookie and the last page it got, and posts the form back as a browser does, with every
''' field of that page.
''' </summary>
Public Class PageVisitor
    Private Shared ReadOnly PageUrl As String = Environment.GetEnvironmentVariable("DENTAL_URL")
    Private ReadOnly Client As New HttpClient()
    Private ReadOnly Fields As New Dictionary(Of String, String)
    Public Property Html As String

    Public Sub New()
        Read(Client.GetAsync(PageUrl).Result)
    End Sub

    ''' <summary>
    ''' Sets fields (name, value, name, value...; a name may be the end of a repeater field's
    ''' name), as the user or the page's scripts would, and presses a control: a submit button
    ''' posts its name and value, any other control posts through __EVENTTARGET.
    ''' </summary>
    Public Sub Press(ByVal control As String, ByVal ParamArray values() As String)
        Dim form As New Dictionary(Of String, String)(Fields)
        For i As Integer = 0 To values.Length - 2 Step 2
            form(FieldName(values(i))) = values(i + 1)
        Next
        Dim submit As Match = Regex.Match(Html, "type=""submit"" name=""((?:[^""]*\$)?" & Regex.Escape(control) & ")"" value=""([^""]*)""")
        If submit.Success Then
            form(submit.Groups(1).Value) = submit.Groups(2).Value
        Else
            form("__EVENTTARGET") = control
        End If
        Read(Client.PostAsync(PageUrl, New FormUrlEncodedContent(form)).Result)
    End Sub

    Public Function Field(ByVal name As String) As String
        Return Fields(FieldName(name))
    End Function

    ''' <summary>The procedures that the entry list shows, in order.</summary>
    Public Function Procedures() As List(Of String)
        Return (From m As Match In Regex.Matches(Html, "<span class=""ProDesc"">(.*?)</span>") Select WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The name of the button or field ending in the given name, in the table row that shows the text.</summary>
    Public Function InRow(ByVal text As String, ByVal name As String) As String
        Dim row As String = Regex.Split(Html, "<tr").Single(Function(r) r.Contains(">" & text & "<"))
        Return Regex.Match(row, "name=""([^""]*\$" & name & ")""").Groups(1).Value
    End Function

    Public Sub AddProcedure(ByVal description As String, ByVal code As String)
        Press("btnAdd", "txtProDesc", description, "hidFootPdCode", code)
    End Sub

    Public Sub SaveCategory(ByVal description As String, ByVal [alias] As String, ByVal status As String, ByVal ParamArray procedures() As String)
        For Each procedure As String In procedures
            AddProcedure(procedure, Code(procedure))
        Next
        Press("btnSave", "txtDentalDesc", description, "txtCatAlias", [alias], "optCatStatus", status)
    End Sub

    ''' <summary>
    ''' Opens the list of categories and edits one: EditRow, then what the page's
    ''' InsertDentalCategory script does with the values that EditRow sends.
    ''' </summary>
    Public Sub EditCategory(ByVal description As String)
        Press("btnView")
        Press(InRow(description, "btnEdit"))
        Dim edit As Match = Regex.Match(Html, "InsertDentalCategory\('(.*?)','(.*?)','(.*?)'\)")
        Dim status As String = Regex.Match(Html, "\$\('#optCatStatus'\)\.val\(""(.*?)""\)").Groups(1).Value
        Press("btnDummy", "txtDentalDesc", edit.Groups(1).Value, "txtCatAlias", edit.Groups(2).Value, "hdnDentCatCode", edit.Groups(3).Value, "optCatStatus", status)
    End Sub

    ''' <summary>The code that the page offers for a procedure, as picking it in the entry row gives.</summary>
    Public Function Code(ByVal procedure As String) As String
        Return Regex.Match(Html, "<option value=""" & Regex.Escape(procedure) & """ data-code=""([^""]*)""").Groups(1).Value
    End Function

    Private Function FieldName(ByVal name As String) As String
        Return Fields.Keys.Single(Function(k) k = name OrElse k.EndsWith("$" & name))
    End Function

    Private Sub Read(ByVal response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.StatusCode = HttpStatusCode.OK, Html)
        Fields.Clear()
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim type As String = Regex.Match(input.Value, "type=""([^""]*)""").Groups(1).Value
            Dim name As Match = Regex.Match(input.Value, "name=""([^""]*)""")
            If name.Success AndAlso type <> "submit" AndAlso type <> "image" AndAlso type <> "button" Then
                Fields(name.Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        For Each selectList As Match In Regex.Matches(Html, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(selectList.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not selected.Success Then selected = Regex.Match(selectList.Groups(2).Value, "<option value=""([^""]*)""")
            Fields(selectList.Groups(1).Value) = selected.Groups(1).Value
        Next
    End Sub
End Class
