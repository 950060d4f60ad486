' Maintains dental categories, each made of a description, an alias, a status and a list of
' procedures shown in the RptrDentalProcEntry repeater. The procedure list lives only in each
' repeater item's hidden inputs. Every add or delete command rebuilds a DataTable from those
' inputs, changes it, and rebinds the repeater. Saving checks the form and passes a
' DentalCategoryDto plus a DentalCategoryItem list to DentalOrderingBLL, with hdnMode ("" for new,
' "E" for edit) deciding the kind of save. The view list (rptView) fills the client fields for
' editing, and btnDummy then reloads that category's procedures from the code in hdnDentCatCode.
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Partial Class EMR_DentalOrderingMaster
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper that registers client scripts and writes the error log for the whole page.
    ''' </summary>
    Dim _genFun As New GenFunction()
    ''' <summary>
    ''' Set to 1 by SaveDentalCategory after a successful save. A new page instance is built on
    ''' every request, so it starts at 0 each time.
    ''' </summary>
    Dim flag As Integer = 0
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On the first load only, the repeater gets an empty table, so it renders just its header
        ' and footer entry row.
        If Not IsPostBack Then
            _genFun.RunScript(Me, "Setwindow()", False)
            FillRepeater()
        End If
    End Sub

    ''' <summary>
    ''' Each script block needs its own key, because RegisterClientScriptBlock ignores a second
    ''' block with the same type and key. The key joins the current time to the second with Rnd, so
    ''' several calls in one request do not collide. With addScriptTag the script is wrapped in a
    ''' jQuery document-ready handler, so it runs after the DOM is built.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional addScriptTag As Boolean = False)
        If (addScriptTag) Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

#Region "Create Dt "
    ''' <summary>
    ''' Binds an empty table with the repeater's columns, which drops every procedure row currently
    ''' shown.
    ''' </summary>
    Private Sub FillRepeater()
        Dim dt As New DataTable
        dt.Columns.Add("Slno")
        dt.Columns.Add("ProDesc")
        dt.Columns.Add("ProCode")
        dt.Columns.Add("Cancelled")

        RptrDentalProcEntry.DataSource = dt
        RptrDentalProcEntry.DataBind()
    End Sub

    ''' <summary>
    ''' Row state is not kept on the server. Both commands first copy every item's hidden inputs
    ''' into dt, numbering Slno 1..n in item order, and cancelled rows are counted too.
    ''' </summary>
    Protected Sub RptrDentalProcEntry_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptrDentalProcEntry.ItemCommand
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim slno As Integer = 0
        Dim j As Integer
        Dim RecordId As Integer = 0
        dt.Columns.Add("Slno")
        dt.Columns.Add("ItemSlno")
        dt.Columns.Add("ProDesc")
        dt.Columns.Add("ProCode")
        dt.Columns.Add("Cancelled")
        Select Case e.CommandName
            Case "AddItem"
                Dim i As Integer

                ' The last control of the repeater is the footer item that holds the entry fields,
                ' so FindControl through its first child resolves the footer inputs.
                Dim ctrl As Control = RptrDentalProcEntry.Controls(RptrDentalProcEntry.Controls.Count - 1).Controls(0)
                If (CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Value = "") Then
                    _genFun.RunScript(Me, "ShowError('Warning','Procedure cannot be blank ');", False)
                    CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Focus()
                    Exit Sub
                End If

                With RptrDentalProcEntry
                    dt.Clear()
                    For i = 0 To RptrDentalProcEntry.Items.Count - 1
                        dr = dt.NewRow
                        slno = slno + 1
                        dr("Slno") = slno
                        dr("ItemSlno") = CType(.Items(i).FindControl("hdnItemId"), HtmlInputHidden).Value

                        dr("ProDesc") = CType(.Items(i).FindControl("hdnProDesc"), HtmlInputHidden).Value
                        dr("ProCode") = CType(.Items(i).FindControl("hdnPdCode"), HtmlInputHidden).Value
                        dr("Cancelled") = CType(.Items(i).FindControl("hdnCancelled"), HtmlInputHidden).Value
                        ' After the loop, RecordId equals the item count. With three existing
                        ' items it is 3, so a new row gets ItemSlno 4.
                        RecordId = CInt(dr("Slno"))
                        dt.Rows.Add(dr)
                    Next
                End With

                ' If the footer carries the ItemSlno of an existing row, dr points at that row,
                ' and the lines below overwrite its description and code in place.
                If dt.Select("ItemSlno='" & CType(ctrl.FindControl("hidFootItemId"), HtmlInputHidden).Value & "'").Count <> 0 Then
                    dr = dt.Select("ItemSlno='" & CType(ctrl.FindControl("hidFootItemId"), HtmlInputHidden).Value & "'").FirstOrDefault

                ElseIf dt.Select("ProDesc='" & CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Value.Replace("'", "''") & "'").Count = 0 AndAlso dt.Select("ProCode='" & CType(ctrl.FindControl("hidFootPdCode"), HtmlInputHidden).Value & "'").Count = 0 Then
                    dr = dt.NewRow       'the add page data
                    slno = slno + 1
                    dr("Slno") = slno
                    dr("ItemSlno") = RecordId + 1
                Else
                    _genFun.RunScript(Me, "ShowError('Warning','Procedure already added');", False)
                    CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Focus()
                    Exit Sub
                End If

                ' This check runs after the row is chosen. An empty footer code stops the add even
                ' when the description text is unique.
                If CType(ctrl.FindControl("hidFootPdCode"), HtmlInputHidden).Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please enter a valid procedure');", False)
                    CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Focus()
                    Exit Sub
                End If

                dr("ProDesc") = CType(ctrl.FindControl("txtProDesc"), HtmlInputText).Value
                dr("ProCode") = CType(ctrl.FindControl("hidFootPdCode"), HtmlInputHidden).Value
                ' New and edited rows are always stored as active, with Cancelled set to "0".
                dr("Cancelled") = "0"
                ' The row is appended only when its code is absent. A row matched by ItemSlno is
                ' already in the table.
                If dt.Select("ProCode='" & CType(ctrl.FindControl("hidFootPdCode"), HtmlInputHidden).Value & "'").Count = 0 Then
                    dt.Rows.Add(dr)
                End If

                dt.AcceptChanges()
                RptrDentalProcEntry.DataSource = dt
                RptrDentalProcEntry.DataBind()
                ' Rebinding recreates the footer, so focus is set on the new footer textbox.
                RptrDentalProcEntry.Controls(RptrDentalProcEntry.Controls.Count - 1).Controls(0).FindControl("txtProDesc").Focus()

                ' Records in view state that an item was added during this page's lifetime.
                ViewState("Added") = "Y"
            ' Deletion is soft: the row stays in the list with Cancelled "C", so it is still
            ' posted to the save. CommandArgument is matched against the freshly numbered Slno,
            ' meaning the item's position including hidden rows.
            Case "DeleteRow"
                With RptrDentalProcEntry
                    dt.Clear()
                    For j = 0 To RptrDentalProcEntry.Items.Count - 1
                        dr = dt.NewRow
                        slno = slno + 1
                        dr("Slno") = slno
                        dr("ItemSlno") = CType(.Items(j).FindControl("hdnItemId"), HtmlInputHidden).Value
                        dr("ProDesc") = CType(.Items(j).FindControl("hdnProDesc"), HtmlInputHidden).Value
                        dr("ProCode") = CType(.Items(j).FindControl("hdnPdCode"), HtmlInputHidden).Value
                        dr("Cancelled") = CType(.Items(j).FindControl("hdnCancelled"), HtmlInputHidden).Value
                        RecordId = CInt(dr("Slno"))
                        dt.Rows.Add(dr)
                    Next
                End With

                dr = dt.Select("Slno='" & e.CommandArgument.ToString() & "'").FirstOrDefault
                dr("Cancelled") = "C"
                dt.AcceptChanges()
                RptrDentalProcEntry.DataSource = dt
                RptrDentalProcEntry.DataBind()

        End Select

    End Sub

    ''' <summary>
    ''' Items marked "C" are hidden from the output but stay in Items, so later rebuilds and the
    ''' save still read them.
    ''' </summary>
    Protected Sub RptrDentalProcEntry_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles RptrDentalProcEntry.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            If (CType(e.Item.FindControl("hdnCancelled"), HtmlInputHidden).Value = "C") Then
                e.Item.Visible = False
            End If

        End If
    End Sub
#End Region

    ''' <summary>
    ''' The checks run in order (description, alias, duplicate description, at least one active
    ''' procedure) and stop at the first failure with a warning and focus. Nothing reaches the BLL
    ''' unless all of them pass.
    ''' </summary>
    Private Function SaveDentalCategory() As Boolean
        Dim _DentalCategoryDto As New DentalCategoryDto()
        Dim _DentalCategoryItem As New List(Of DentalCategoryItem)()
        Dim _DentalOrderingBLL As New DentalOrderingBLL()
        Dim IsSaved As Boolean
        Try
            If txtDentalDesc.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter a category description');", False)
                txtDentalDesc.Focus()
                Return False
            End If
            If txtCatAlias.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter category alias');", False)
                txtCatAlias.Focus()
                Return False
            End If
            ' In new mode any category already matching the description counts as a duplicate.
            ' Edit mode passes the category's own code as the second argument.
            If hdnMode.Value = "" Then
                Dim dt_cat As DataTable = _DentalOrderingBLL.LoadCatProceduresByDesc(txtDentalDesc.Value, "")
                If (Not IsNothing(dt_cat) AndAlso dt_cat.Rows.Count > 0) Then
                    _genFun.RunScript(Me, "ShowError('Warning','Duplicate category description');", False)
                    txtDentalDesc.Focus()
                    Return False
                End If
            End If
            If hdnMode.Value = "E" Then
                Dim dt_catEdit As DataTable = _DentalOrderingBLL.LoadCatProceduresByDesc(txtDentalDesc.Value, hdnDentCatCode.Value.Trim)
                If (Not IsNothing(dt_catEdit) AndAlso dt_catEdit.Rows.Count > 0) Then
                    _genFun.RunScript(Me, "ShowError('Warning','Duplicate category description');", False)
                    txtDentalDesc.Focus()
                    Return False
                End If
            End If
            If (RptrDentalProcEntry.Items.Count = 0) Then
                _genFun.RunScript(Me, "ShowError('Warning','Please select a procedure');", False)
                CType(RptrDentalProcEntry.Controls(RptrDentalProcEntry.Controls.Count - 1).Controls(0).FindControl("txtProDesc"), HtmlInputText).Focus()
                Return False
            Else
                ' Set to 1 as soon as one row is found whose Cancelled is not "C". A list holding
                ' only deleted rows is treated like an empty one.
                Dim hasActiveRow As Integer = 0
                With RptrDentalProcEntry
                    For i = 0 To RptrDentalProcEntry.Items.Count - 1
                        If (CType(.Items(i).FindControl("hdnCancelled"), HtmlInputHidden).Value <> "C") Then
                            hasActiveRow = 1
                            Exit For

                        End If
                    Next
                End With
                If (hasActiveRow = 0) Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please select a procedure');", False)
                    CType(RptrDentalProcEntry.Controls(RptrDentalProcEntry.Controls.Count - 1).Controls(0).FindControl("txtProDesc"), HtmlInputText).Focus()
                    Return False
                End If
            End If

            _DentalCategoryDto.CatDesc = txtDentalDesc.Value.Trim
            _DentalCategoryDto.CatAlias = txtCatAlias.Value.Trim
            _DentalCategoryDto.Status = optCatStatus.Value.Trim
            ' If the session has no UserCode, ToString throws. The catch below logs the error, and
            ' the function returns False by default.
            _DentalCategoryDto.User = Session("UserCode").ToString()
            _DentalCategoryDto.DcCode = hdnDentCatCode.Value.Trim

            With RptrDentalProcEntry
                For i = 0 To RptrDentalProcEntry.Items.Count - 1
                    ' Only rows with Cancelled "1" are left out. Rows marked "C" are sent with
                    ' CancelVal "C" alongside the active "0" rows, so the BLL receives the
                    ' deletions.
                    If (CType(.Items(i).FindControl("hdnCancelled"), HtmlInputHidden).Value <> "1") Then
                        Dim _DentalCat As New DentalCategoryItem()
                        _DentalCat.ProDesc = CType(.Items(i).FindControl("hdnProDesc"), HtmlInputHidden).Value
                        _DentalCat.ProCode = CType(.Items(i).FindControl("hdnPdCode"), HtmlInputHidden).Value
                        _DentalCat.CancelVal = CType(.Items(i).FindControl("hdnCancelled"), HtmlInputHidden).Value

                        _DentalCategoryItem.Add(_DentalCat)
                    End If
                Next
            End With
            ' hdnMode goes to the BLL unchanged, so the mode set by rptView_ItemCommand or Clear
            ' decides how the list is stored.
            IsSaved = _DentalOrderingBLL.InsertDentalCategoryList(_DentalCategoryDto, _DentalCategoryItem, hdnMode.Value)
            If IsSaved Then
                _genFun.RunScript(Me, "ShowError('Info','Data Saved')", False)
                _genFun.RunScript(Me, "ClearVal();", False)
                flag = 1
                Return True

            Else
                _genFun.RunScript(Me, "ShowError('Error','Error While Saving')", False)
                Return False
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Error While Saving')", False)
        End Try
    End Function

    ''' <summary>
    ''' Puts the form back into new-category state: status "Y", no category code, an empty mode and
    ''' an empty procedure list.
    ''' </summary>
    Private Sub Clear()
        txtCatAlias.Value = ""
        txtDentalDesc.Value = ""
        optCatStatus.Value = "Y"
        hdnDentCatCode.Value = ""
        hdnMode.Value = ""
        FillRepeater()
    End Sub

    Protected Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Clear()
    End Sub

    ''' <summary>
    ''' The form is cleared only after a successful save, so rejected input stays on screen for
    ''' correction.
    ''' </summary>
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If SaveDentalCategory() Then
            Clear()
        End If
    End Sub

#Region "for edit"
    ''' <summary>
    ''' Binds the stored procedures of the category in hdnDentCatCode. When no mode is set, it hides
    ''' the footer entry row and the cancel buttons on the client, so the list is shown read-only.
    ''' </summary>
    Private Sub LoadCategorywiseProcedures()
        Dim _DentalOrderingBLL As New DentalOrderingBLL()
        Dim dt As DataTable
        Try
            dt = _DentalOrderingBLL.LoadCatProcedures(hdnDentCatCode.Value.Trim)
            RptrDentalProcEntry.DataSource = dt
            RptrDentalProcEntry.DataBind()
            RunScript("scrolltbl();", True)
            If hdnMode.Value = "" Then
                RunScript("$('.FootData').css('display','none');", False)
                RunScript("$('input[id*=BtnCancel]').css('display','none');", False)

            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Server-side trigger that loads the procedures for whatever category code the page currently
    ''' holds.
    ''' </summary>
    Protected Sub btnDummy_Click(sender As Object, e As EventArgs) Handles btnDummy.ServerClick
        LoadCategorywiseProcedures()
    End Sub

    Protected Sub btnFill_Click(sender As Object, e As EventArgs) Handles btnFill.ServerClick
        FillRepeater()
    End Sub

    ''' <summary>
    ''' Clear runs first, so any unsaved entry is discarded before the category list opens. The
    ''' Cancelled column is added so the rows carry the same field as the entry repeater.
    ''' </summary>
    Protected Sub btnView_ServerClick(sender As Object, e As EventArgs) Handles btnView.ServerClick
        Dim _DentalOrderingBLL As New DentalOrderingBLL()
        Dim dt As DataTable
        Clear()
        dt = _DentalOrderingBLL.GetDentalCategories("", "Y")
        dt.Columns.Add("Cancelled")
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            rptView.DataSource = dt
            rptView.DataBind()

            lblOPNoAdvice.InnerText = ""
        Else
            lblOPNoAdvice.InnerText = "No Masters Found..!"
        End If
        ' Each script is wrapped in document-ready, so the overlay, the dialog and the table
        ' scrolling apply after the page renders.
        RunScript("$('#divOverlayAdvice').show();", True)
        RunScript("$('#divView').show();", True)
        RunScript("scrolltbl();", True)
    End Sub

    ''' <summary>
    ''' Finds the rptView item whose hidden code equals CommandArgument. It copies that item's
    ''' values into the client inputs by script, then sets the category code and edit mode on the
    ''' server and stops at the first match.
    ''' </summary>
    Protected Sub rptView_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptView.ItemCommand
        Dim dt As New DataTable
        Dim j As Integer
        Dim genfun As New GenFunction()
        Dim catcode, catdesc, catalias, status As String
        Select Case e.CommandName
            Case "EditRow"


                With rptView
                    dt.Clear()
                    For j = 0 To rptView.Items.Count - 1

                        If e.CommandArgument = CType(.Items(j).FindControl("hdnPdCOde"), HtmlInputHidden).Value Then
                            catdesc = CType(rptView.Items(j).FindControl("HdnToothName"), HtmlInputHidden).Value
                            catcode = CType(rptView.Items(j).FindControl("hdnPdCOde"), HtmlInputHidden).Value
                            catalias = CType(rptView.Items(j).FindControl("HdnToothNo"), HtmlInputHidden).Value
                            status = CType(rptView.Items(j).FindControl("HdnStatus"), HtmlInputHidden).Value
                            hdnDentCatCode.Value = catcode

                            genfun.RunScript(Me, "$('#txtDentalDesc').val('" + Web.HttpUtility.JavaScriptStringEncode(catdesc) + "');", False)
                            ' The overload with True adds the surrounding double quotes, so these
                            ' values are not wrapped in single quotes like the description is.
                            genfun.RunScript(Me, "$('#hdnDentCatCode').val(" + Web.HttpUtility.JavaScriptStringEncode(catcode, True) + ");", False)
                            genfun.RunScript(Me, "$('#txtCatAlias').val(" + Web.HttpUtility.JavaScriptStringEncode(catalias, True) + ");", False)
                            genfun.RunScript(Me, "$('#optCatStatus').val(" + Web.HttpUtility.JavaScriptStringEncode(status, True) + ");", False)
                            ' Removes the current selection first, then marks the option whose
                            ' value equals the status, so exactly one option ends up selected.
                            genfun.RunScript(Me, "$('option:selected', 'select[name=optCatStatus]').removeAttr('selected');", False)
                            genfun.RunScript(Me, "$('#optCatStatus').find('option[value=" + Web.HttpUtility.JavaScriptStringEncode(status) + "]').attr('selected','selected');", False)
                            genfun.RunScript(Me, "InsertDentalCategory('" + Web.HttpUtility.JavaScriptStringEncode(catdesc) + "','" + Web.HttpUtility.JavaScriptStringEncode(catalias) + "','" + Web.HttpUtility.JavaScriptStringEncode(catcode) + "');", False)
                            ' Marks the page as editing, so the next save passes "E" and the
                            ' duplicate check uses this category's code.
                            hdnMode.Value = "E"
                            Exit Sub
                        End If
                    Next
                End With
        End Select
    End Sub
#End Region


End Class
