<%@ Page AutoEventWireup="false" Inherits="EMR_DentalOrderingMaster" %>

<!DOCTYPE html>
<html>
<head>
    <title>Dental Category Master</title>
    <style>
        body { font-family: sans-serif; font-size: 14px; }
        .tblScroll { max-height: 300px; overflow-y: auto; margin: 8px 0; }
        .ProDesc { cursor: pointer; text-decoration: underline; }
        #divMessage { padding: 6px; margin-bottom: 8px; border: 1px solid #c90; background: #ffd; }
        #divOverlayAdvice { position: fixed; top: 0; right: 0; bottom: 0; left: 0; background: rgba(0, 0, 0, 0.3); }
        #divView { position: fixed; top: 10%; left: 20%; width: 60%; padding: 10px; background: #fff; border: 1px solid #888; }
    </style>
    <script src="node_modules/jquery/dist/jquery.min.js"></script>
    <script>
        // Fits the page's window to the screen.
        function Setwindow() {
            window.moveTo(0, 0);
            window.resizeTo(screen.availWidth, screen.availHeight);
        }

        // Shows a message and its type (Warning, Info, Error) to the user.
        function ShowError(type, message) {
            $(function () { $('#divMessage').text(type + ': ' + message).show(); });
        }

        // Scrolls the lists back to their top.
        function scrolltbl() {
            $('.tblScroll').scrollTop(0);
        }

        // After a save: empties the form and has the server bind an empty procedure list.
        function ClearVal() {
            $('#txtDentalDesc, #txtCatAlias, #hdnDentCatCode, #hdnMode').val('');
            $('#optCatStatus').val('Y');
            setTimeout(function () { $('#btnFill').click(); }, 0);
        }

        // Edit: puts the chosen category into the form, closes the list and has the server load
        // the category's procedures.
        function InsertDentalCategory(desc, alias, code) {
            $('#txtDentalDesc').val(desc);
            $('#txtCatAlias').val(alias);
            $('#hdnDentCatCode').val(code);
            $('#divView, #divOverlayAdvice').hide();
            setTimeout(function () { $('#btnDummy').click(); }, 0);
        }

        // Picking a procedure in the entry row puts its code into the row; a description that is
        // no procedure leaves the code empty.
        $(document).on('input change', 'input[name$=txtProDesc]', function () {
            var text = this.value;
            var option = $('#lstProcedures option').filter(function () { return this.value === text; });
            $(this).closest('tr').find('input[name$=hidFootPdCode]').val(option.length ? option.attr('data-code') : '');
        });

        // Clicking a listed procedure puts it into the entry row, so that Add replaces it.
        $(document).on('click', '.ProDesc', function () {
            var row = $(this).closest('tr'), foot = $('.FootData');
            foot.find('input[name$=hidFootItemId]').val(row.find('input[name$=hdnItemId]').val());
            foot.find('input[name$=hidFootPdCode]').val(row.find('input[name$=hdnPdCode]').val());
            foot.find('input[name$=txtProDesc]').val(row.find('input[name$=hdnProDesc]').val()).focus();
        });
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager2" runat="server" />
        <asp:UpdateProgress ID="updateProgress1" runat="server">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <div id="divMessage" style="display: none"></div>

        <asp:ObjectDataSource ID="odsProcedures" runat="server" TypeName="Cylaza.Mediware.CAS.Core.DentalOrderingBLL" SelectMethod="GetProcedures" />
        <datalist id="lstProcedures">
            <asp:Repeater ID="rptProcedures" runat="server" DataSourceID="odsProcedures">
                <ItemTemplate><option value="<%# HttpUtility.HtmlEncode(Eval("ProDesc")) %>" data-code="<%# HttpUtility.HtmlEncode(Eval("ProCode")) %>"></option></ItemTemplate>
            </asp:Repeater>
        </datalist>

        <h3>Dental Category Master</h3>
        <asp:UpdatePanel ID="updDentalProcedures" runat="server">
            <ContentTemplate>
                <label id="lblDentalDesc" runat="server" for="txtDentalDesc">Category Description</label>
                <input type="text" id="txtDentalDesc" runat="server" />
                <label id="lblCatAlias" runat="server" for="txtCatAlias">Alias</label>
                <input type="text" id="txtCatAlias" runat="server" />
                <label id="lblCatStatus" runat="server" for="optCatStatus">Status</label>
                <select id="optCatStatus" runat="server">
                    <option value="Y">Active</option>
                    <option value="N">Inactive</option>
                </select>
                <input type="hidden" id="hdnDentCatCode" runat="server" />
                <div class="tblScroll">
                    <asp:Repeater ID="RptrDentalProcEntry" runat="server">
                        <HeaderTemplate>
                            <table>
                                <tr><th>Sl No</th><th>Procedure</th><th>Code</th><th></th></tr>
                        </HeaderTemplate>
                        <ItemTemplate>
                            <tr>
                                <td><%# Eval("Slno") %></td>
                                <td><span class="ProDesc"><%# HttpUtility.HtmlEncode(Eval("ProDesc")) %></span></td>
                                <td><%# HttpUtility.HtmlEncode(Eval("ProCode")) %></td>
                                <td>
                                    <input type="hidden" id="hdnItemId" runat="server" value='<%# Eval("ItemSlno") %>' />
                                    <input type="hidden" id="hdnProDesc" runat="server" value='<%# Eval("ProDesc") %>' />
                                    <input type="hidden" id="hdnPdCode" runat="server" value='<%# Eval("ProCode") %>' />
                                    <input type="hidden" id="hdnCancelled" runat="server" value='<%# Eval("Cancelled") %>' />
                                    <asp:Button ID="BtnCancel" runat="server" Text="Remove" CommandName="DeleteRow" CommandArgument='<%# Eval("Slno") %>' />
                                </td>
                            </tr>
                        </ItemTemplate>
                        <FooterTemplate>
                                <tr class="FootData">
                                    <td></td>
                                    <td>
                                        <input type="text" id="txtProDesc" runat="server" list="lstProcedures" />
                                        <input type="hidden" id="hidFootItemId" runat="server" />
                                        <input type="hidden" id="hidFootPdCode" runat="server" />
                                    </td>
                                    <td></td>
                                    <td><asp:Button ID="btnAdd" runat="server" Text="Add" CommandName="AddItem" /></td>
                                </tr>
                            </table>
                        </FooterTemplate>
                    </asp:Repeater>
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>

        <asp:UpdatePanel ID="Updatepanelother" runat="server">
            <ContentTemplate>
                <asp:Button ID="btnNew" runat="server" Text="New" />
                <asp:Button ID="btnSave" runat="server" Text="Save" />
                <input type="button" id="btnView" runat="server" value="View" />
                <asp:Button ID="btnClose" runat="server" Text="Close" OnClientClick="window.close(); return false;" />
                <button type="button" id="btnDummy" runat="server" style="display: none"></button>
                <button type="button" id="btnFill" runat="server" style="display: none"></button>
                <input type="hidden" id="hdnMode" runat="server" />

                <div id="divOverlayAdvice" style="display: none"></div>
                <div id="divView" style="display: none">
                    <asp:ImageButton ID="imgotheradvice" runat="server" ImageUrl="data:image/gif;base64,R0lGODlhAQABAIAAAP///wAAACH5BAEAAAAALAAAAAABAAEAAAICRAEAOw==" AlternateText="Close" ToolTip="Close" Width="16" Height="16" BorderWidth="1" OnClientClick="$('#divView, #divOverlayAdvice').hide(); return false;" />
                    <div class="tblScroll">
                        <asp:Repeater ID="rptView" runat="server">
                            <HeaderTemplate>
                                <table>
                                    <tr><th>Description</th><th>Alias</th><th></th></tr>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr>
                                    <td><%# HttpUtility.HtmlEncode(Eval("CatDesc")) %></td>
                                    <td><%# HttpUtility.HtmlEncode(Eval("CatAlias")) %></td>
                                    <td>
                                        <input type="hidden" id="hdnPdCOde" runat="server" value='<%# Eval("DcCode") %>' />
                                        <input type="hidden" id="HdnToothName" runat="server" value='<%# Eval("CatDesc") %>' />
                                        <input type="hidden" id="HdnToothNo" runat="server" value='<%# Eval("CatAlias") %>' />
                                        <input type="hidden" id="HdnStatus" runat="server" value='<%# Eval("Status") %>' />
                                        <asp:Button ID="btnEdit" runat="server" Text="Edit" CommandName="EditRow" CommandArgument='<%# Eval("DcCode") %>' />
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>
                    <span id="lblOPNoAdvice" runat="server"></span>
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
