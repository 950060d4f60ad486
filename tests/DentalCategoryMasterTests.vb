''' <summary>
''' The jobs of the Dental Category master page, through the page as the host serves it. Each
''' test uses category descriptions of its own, since they share one database.
''' </summary>
Public Class DentalCategoryMasterTests

    <Fact>
    Public Sub NewVisitorGetsAnEmptyEntryRow()
        Dim visitor As New PageVisitor()
        Assert.Contains("Setwindow()", visitor.Html)
        Assert.Equal("", visitor.Field("txtProDesc"))
        ' The pattern accepts any naming-container prefix before $btnAdd, the same form Press
        ' searches for, so this confirms that the add button is one Press can post.
        Assert.Matches("type=""submit"" name=""[^""]*\$btnAdd""", visitor.Html)
        ' Procedures reads only spans with class ProDesc, so an empty list means the page rendered
        ' no listed procedure.
        Assert.Empty(visitor.Procedures())
    End Sub

#Region "Procedure entry list"
    <Fact>
    Public Sub PickOffersTheProceduresWithTheirCodes()
        Dim visitor As New PageVisitor()
        ' Code returns the data-code of the option whose value is the description, and an empty
        ' string when no option matches, so comparing with a real code also proves that the option
        ' is offered.
        Assert.Equal("DP02", visitor.Code("Tooth extraction"))
        Assert.Equal("DP06", visitor.Code("Dental crown"))
    End Sub

    <Fact>
    Public Sub AddTwoProcedures()
        Dim visitor As New PageVisitor()
        ' AddProcedure fills the description and the code into the entry row and posts btnAdd, as
        ' picking an offered procedure would.
        visitor.AddProcedure("Tooth extraction", "DP02")
        visitor.AddProcedure("Dental crown", "DP06")
        Assert.Equal({"Tooth extraction", "Dental crown"}, visitor.Procedures())
        ' Read rebuilds Fields from each response, so this reads the entry row as the page
        ' rendered it after the add.
        Assert.Equal("", visitor.Field("txtProDesc"))
    End Sub

    <Fact>
    Public Sub AddRefusesBlankDuplicateAndUnknownProcedures()
        Dim visitor As New PageVisitor()
        visitor.AddProcedure("", "")
        Assert.Contains("Procedure cannot be blank", visitor.Html)
        visitor.AddProcedure("Tooth extraction", "DP02")
        visitor.AddProcedure("Tooth extraction", "DP02")
        Assert.Contains("Procedure already added", visitor.Html)
        ' A description with no code stands for text typed without picking an offered procedure.
        visitor.AddProcedure("Dental floss", "")
        Assert.Contains("Please enter a valid procedure", visitor.Html)
        ' None of the refused presses changed the list, so only the first extraction remains.
        Assert.Equal({"Tooth extraction"}, visitor.Procedures())
        ' A description with an apostrophe is added once, and then found as a duplicate.
        visitor.AddProcedure("Child's check-up", "DP07")
        ' A different code with the same description is still refused, so the duplicate check goes
        ' by description.
        visitor.AddProcedure("Child's check-up", "DP08")
        Assert.Contains("Procedure already added", visitor.Html)
    End Sub

    <Fact>
    Public Sub ReplaceAListedProcedure()
        Dim visitor As New PageVisitor()
        visitor.AddProcedure("Tooth extraction", "DP02")
        visitor.AddProcedure("Dental crown", "DP06")
        ' Clicking the listed procedure puts its item id into the entry row.
        Dim itemId As String = visitor.Field(visitor.InRow("Dental crown", "hdnItemId"))
        ' Press sets the entry fields and the item id before posting btnAdd, and the new procedure
        ' takes the replaced row's place in the order.
        visitor.Press("btnAdd", "txtProDesc", "Composite filling", "hidFootPdCode", "DP04", "hidFootItemId", itemId)
        Assert.Equal({"Tooth extraction", "Composite filling"}, visitor.Procedures())
    End Sub

    <Fact>
    Public Sub RemoveThenAdd()
        Dim visitor As New PageVisitor()
        visitor.AddProcedure("Tooth extraction", "DP02")
        visitor.AddProcedure("Dental crown", "DP06")
        ' InRow needs exactly one table row containing the text, because Single throws on zero or
        ' several rows.
        visitor.Press(visitor.InRow("Tooth extraction", "BtnCancel"))
        Assert.Equal({"Dental crown"}, visitor.Procedures())
        visitor.AddProcedure("Oral examination", "DP01")
        ' A procedure added after a removal goes to the end of the remaining list.
        Assert.Equal({"Dental crown", "Oral examination"}, visitor.Procedures())
    End Sub
#End Region

#Region "Categories"
    <Fact>
    Public Sub SaveANewCategory()
        Dim visitor As New PageVisitor()
        ' SaveCategory looks up each procedure's code on the page, adds the procedures one at a
        ' time, then posts btnSave with the description, alias and status.
        visitor.SaveCategory("Extractions", "EXT", "Y", "Tooth extraction", "Oral examination")
        Assert.Contains("Data Saved", visitor.Html)
        Assert.Equal("", visitor.Field("txtDentalDesc"))
        Assert.Empty(visitor.Procedures())
        visitor.EditCategory("Extractions")
        Assert.Equal("EXT", visitor.Field("txtCatAlias"))
        ' When the category is reopened, its procedures come back sorted by description, not in
        ' the order they were added.
        Assert.Equal({"Oral examination", "Tooth extraction"}, visitor.Procedures())
    End Sub

    <Fact>
    Public Sub NewEmptiesTheForm()
        Dim visitor As New PageVisitor()
        visitor.AddProcedure("Tooth extraction", "DP02")
        ' Values are typed into the header fields with this press, so the test shows that New
        ' clears entered data and not just the defaults.
        visitor.Press("btnNew", "txtDentalDesc", "Unsaved", "txtCatAlias", "UNS", "optCatStatus", "N")
        Assert.Equal("", visitor.Field("txtDentalDesc"))
        Assert.Equal("", visitor.Field("txtCatAlias"))
        ' The status goes back to Y whatever value was posted.
        Assert.Equal("Y", visitor.Field("optCatStatus"))
        Assert.Empty(visitor.Procedures())
    End Sub

    <Fact>
    Public Sub ViewListsTheActiveCategories()
        Dim visitor As New PageVisitor()
        visitor.SaveCategory("Crowns", "CRN", "Y", "Dental crown")
        ' A category with status N is saved so that the view can be shown to leave it out.
        visitor.SaveCategory("Old crowns", "OLD", "N", "Dental crown")
        visitor.Press("btnView")
        ' The list is made visible by a client script, so the test looks for that script in the
        ' response.
        Assert.Contains("$('#divView').show();", visitor.Html)
        ' The angle brackets require the whole element text, so >Crowns< is not matched by Old
        ' crowns.
        Assert.Contains(">Crowns<", visitor.Html)
        Assert.Contains(">CRN<", visitor.Html)
        Assert.DoesNotContain(">Old crowns<", visitor.Html)
    End Sub

    <Fact>
    Public Sub EditUpdatesTheCategory()
        Dim visitor As New PageVisitor()
        visitor.SaveCategory("Endodontics", "END", "Y", "Root canal treatment", "Dental crown")
        visitor.EditCategory("Endodontics")
        ' hdnMode holds E once a category has been opened for editing.
        Assert.Equal("E", visitor.Field("hdnMode"))
        Assert.Equal({"Dental crown", "Root canal treatment"}, visitor.Procedures())
        visitor.Press(visitor.InRow("Dental crown", "BtnCancel"))
        visitor.AddProcedure("Composite filling", "DP04")
        ' Only the alias is changed here, and the other fields keep what EditCategory posted.
        visitor.Press("btnSave", "txtCatAlias", "ENDO")
        Assert.Contains("Data Saved", visitor.Html)
        visitor.EditCategory("Endodontics")
        Assert.Equal("ENDO", visitor.Field("txtCatAlias"))
        Assert.Equal({"Composite filling", "Root canal treatment"}, visitor.Procedures())
        ' Exactly one listing of the description shows that the edit changed the existing category
        ' instead of adding a second one.
        Assert.Single(Regex.Matches(visitor.Html, ">Endodontics<"))
    End Sub

    <Fact>
    Public Sub SaveRefusesMissingFieldsAndProcedures()
        Dim visitor As New PageVisitor()
        visitor.SaveCategory("", "MIS", "Y", "Tooth extraction")
        Assert.Contains("Please enter a category description", visitor.Html)
        ' A refused save keeps what was entered.
        visitor.Press("btnSave", "txtDentalDesc", "Missing", "txtCatAlias", "")
        ' With a description now given, the alias check is the one that reports.
        Assert.Contains("Please enter category alias", visitor.Html)
        Assert.Equal("Missing", visitor.Field("txtDentalDesc"))
        Assert.Equal({"Tooth extraction"}, visitor.Procedures())
        visitor.Press(visitor.InRow("Tooth extraction", "BtnCancel"))
        visitor.Press("btnSave", "txtCatAlias", "MIS")
        ' With both fields filled and the only procedure removed, the save is refused for its
        ' empty list.
        Assert.Contains("Please select a procedure", visitor.Html)
        visitor.Press("btnNew")
        visitor.SaveCategory("Missing", "MIS", "Y")
        Assert.Contains("Please select a procedure", visitor.Html)
        ' A save that fails in the database (a procedure no longer in the master) is reported.
        visitor.AddProcedure("Retired procedure", "DP99")
        ' DP99 passes the entry row's checks, and the failure comes only at save time, when the
        ' description must survive.
        visitor.Press("btnSave")
        Assert.Contains("Error While Saving", visitor.Html)
        Assert.Equal("Missing", visitor.Field("txtDentalDesc"))
        visitor.Press("btnView")
        ' The view has no Missing category, so nothing of the failed save was kept.
        Assert.DoesNotContain(">Missing<", visitor.Html)
    End Sub

    <Fact>
    Public Sub DuplicateDescriptionIsRefusedInBothModes()
        Dim visitor As New PageVisitor()
        visitor.SaveCategory("Fillings", "FIL", "Y", "Composite filling")
        visitor.SaveCategory("Cleaning", "CLN", "Y", "Scaling and polishing")
        ' The same description is refused even with a different alias.
        visitor.SaveCategory("Fillings", "FIL2", "Y", "Dental crown")
        Assert.Contains("Duplicate category description", visitor.Html)
        visitor.EditCategory("Cleaning")
        ' In edit mode, renaming Cleaning to another category's description is refused as well.
        visitor.Press("btnSave", "txtDentalDesc", "Fillings")
        Assert.Contains("Duplicate category description", visitor.Html)
        visitor.Press("btnView")
        ' One Fillings entry and Cleaning still listed show that neither refused save changed the
        ' data.
        Assert.Single(Regex.Matches(visitor.Html, ">Fillings<"))
        Assert.Contains(">Cleaning<", visitor.Html)
    End Sub
#End Region
End Class
