<%@ Page Language="VB" AutoEventWireup="false" Inherits="admin_pstrength_Default" ViewStateEncryptionMode="Always" CodeBehind="Default.aspx.vb" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server" id="Head1">
<link runat='server' href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<link runat='server' href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-3.4.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8806.min.js"></script>
<title></title>
<asp:Literal runat="server" ID="litHead"></asp:Literal>
<telerik:RadCodeBlock runat="server"><%= Telerik.Web.SkinRegistrar.GetWebResourceUrl(Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %></telerik:RadCodeBlock>
<telerik:RadCodeBlock runat="server" ID="RadCodeBlock1">
<script type="text/javascript" language="javascript">
    function onGridMenuClicked(sender, eventArgs) {
        var item = eventArgs.get_item();

        if (item.get_text() == 'Delete Policy') {
            var alertMessage = "Are you sure you want to delete the selected Policy - any affected Password Lists will be set back to the Default Policy?";
            var proceed = confirm(alertMessage);
            if (!proceed) {
                eventArgs.set_cancel(true);
                sender.findItemByValue("RootMenu").close();
            }
            else
                displayPopupMessage('Policy Successfully Deleted');
        }
    }
</script>
</telerik:RadCodeBlock></head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager runat="server" ID="RadScriptManager1" AsyncPostBackTimeout="3600" />
    <telerik:RadAjaxManager runat="server" ID="RadAjaxManager1" AsyncPostBackTimeout="3600">
        <AjaxSettings>
            <telerik:AjaxSetting AjaxControlID="RadGrid1">
                    <UpdatedControls>
                        <telerik:AjaxUpdatedControl ControlID="RadGrid1"/>
                    </UpdatedControls>
                </telerik:AjaxSetting>
            </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel runat="server" ID="MainPanel" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
     <div class="title"><asp:Image ID="Image2" runat="server" ImageUrl="~/images/black-strength-policies-16.png" ImageAlign="Baseline" />&nbsp;Password Strength Policies</div> 
    <div class="line" style="width: 250px;"></div> 
    Listed below are all the Password Strength Policies specified for Passwordstate. Please note you cannot delete the 'Default Policy'.
    <br /><br /><br />
     <telerik:RadGrid runat="server" ID="RadGrid1" AllowPaging="true" AllowSorting="true" Skin="Metro" AutoGenerateColumns="false" AllowColumnResize="True" PageSize="10" ShowStatusBar="True" EnableLinqExpressions="false">
            
            <MasterTableView DataKeyNames="PasswordStrengthPolicyID" ClientDataKeyNames="PasswordStrengthPolicyID" AllowFilteringByColumn="false" HierarchyLoadMode="ServerBind">
                 <NestedViewTemplate>
        <!-- Don't need to see the following label - it's just there so we can test in the RadGrid1_PreRender method if we need to hide the expansion arrow image if there are no records -->
        <asp:Label runat="server" ID="Label1" Visible="false" Text='<%# Bind("PasswordStrengthPolicyID") %>'></asp:Label>
        
        <asp:Repeater runat="server" ID="Repeater1" DataSourceID="SqlDataSource2">
            <ItemTemplate>
             
                 <div style="padding-left: 83px; padding-bottom: 5px;">
                     <asp:image runat="server" ID="PasswordListImage" BorderWidth="0" ImageUrl='<%#IIf(HttpUtility.HtmlEncode(DataBinder.Eval(Container.DataItem, "ImageFileName").ToString()) <> "", "~/images/lookupimages/" & HttpUtility.HtmlEncode(DataBinder.Eval(Container.DataItem, "ImageFileName").ToString()), "~/images/bullet_key.png") %>' Style="vertical-align: middle; width: 12px; height: 12px;"/>
                     <%#HttpUtility.HtmlEncode(DataBinder.Eval(Container.DataItem,"PasswordList")) %> 
                     (Tree Path = <%#HttpUtility.HtmlEncode(DataBinder.Eval(Container.DataItem,"TreePath"))%>)
                     <br />
                </div>

          </ItemTemplate>
        </asp:Repeater>
    </NestedViewTemplate>

                <PagerStyle Mode="NextPrevAndNumeric" />
                <Columns>
                     <telerik:GridTemplateColumn UniqueName="ActionsColumn" HeaderText="Actions" AllowFiltering="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Left" HeaderStyle-Width="60px" ItemStyle-Width="60px">  
                        <ItemTemplate>
        <telerik:RadMenu ID="RadMenu1" runat="server" Skin="Metro" style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" BorderColor="Transparent" BackColor="Transparent" ForeColor="Transparent" ClickToOpen="true" ExpandAnimation-Duration="1" CollapseAnimation-Duration="1" Value="RootMenu" OnItemClick="RadMenu1_ItemClick">
                            <Items>                        
                                <telerik:RadMenuItem GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" PostBack="false" style="height:18px; margin-top: -2px; cursor: pointer;" ImageUrl="~/images/action3.png" HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png" >
                                <Items>
                                     <telerik:RadMenuItem FocusedCssClass="BaseColor" Text="Delete Policy" ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;"></telerik:RadMenuItem>   
                                </Items>
                                </telerik:RadMenuItem>
                            </Items>
                            </telerik:RadMenu>
                    </ItemTemplate>
                    </telerik:GridTemplateColumn>   
                    <telerik:GridTemplateColumn DataField="PasswordStrengthPolicyID" UniqueName="PasswordStrengthPolicyID" SortExpression="PasswordStrengthPolicyID" HeaderText="PasswordStrengthPolicyID" DataType="System.Int16" Visible="false">  
                        <ItemTemplate><%#Eval("PasswordStrengthPolicyID")%></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>                                           
                    <telerik:GridTemplateColumn UniqueName="PolicyName" DataField="PolicyName" SortExpression="PolicyName" HeaderText="Policy Name" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left">  
                        <ItemTemplate>
            <asp:LinkButton runat="server" ID="LinkButton1" CssClass="GridHyperlink" CommandName="EditPolicy" CommandArgument='<%# Eval("PasswordStrengthPolicyID")%>'><%#HttpUtility.HtmlEncode(Eval("PolicyName"))%></asp:LinkButton>
            &nbsp;<asp:image runat="server" ID="BalloonHelp" ImageUrl="~/images/comment.png" ImageAlign="AbsBottom" ToolTip='<%#HttpUtility.HtmlEncode(Eval("PolicyDescription")) %>' />
            </ItemTemplate>
                    </telerik:GridTemplateColumn> 
                    <telerik:GridTemplateColumn DataField="MinimumLowerCaseCharacters" UniqueName="MinimumLowerCaseCharacters" HeaderText="Min Lowercase" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("MinimumLowerCaseCharacters")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn> 
                    <telerik:GridTemplateColumn DataField="MinimumUpperCaseCharacters" UniqueName="MinimumUpperCaseCharacters" HeaderText="Min Uppercase" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("MinimumUpperCaseCharacters")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="MinimumNumericCharacters" UniqueName="MinimumNumericCharacters" HeaderText="Min Numerics" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("MinimumNumericCharacters")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="MinimumSymbolCharacters" UniqueName="MinimumSymbolCharacters" HeaderText="Min Symbols" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("MinimumSymbolCharacters")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="PreferredPasswordLength" UniqueName="PreferredPasswordLength" HeaderText="Preferred Length" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("PreferredPasswordLength")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="RequiresUpperAndLowerCase" UniqueName="RequiresUpperAndLowerCase" HeaderText="Requires Upper/Lower" DataType="System.String" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><asp:Image runat="server" ID="Image1" BorderWidth="0" ImageUrl='<%#IIf(DataBinder.Eval(Container.DataItem, "RequiresUpperAndLowerCase") = "True", "/images/yes.png", "~/images/no.png") %>' Style="vertical-align: middle;"/>
        </ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="PasswordStrengthCompliance" UniqueName="PasswordStrengthCompliance" HeaderText="Compliance Strength" DataType="System.String" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#GetPasswordStrengthText(CStr(Eval("PasswordStrengthCompliance"))) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="ComplianceMandatory" UniqueName="ComplianceMandatory" HeaderText="Compliance Mandatory" DataType="System.String" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><asp:Image runat="server" ID="Image2" BorderWidth="0" ImageUrl='<%#IIf(DataBinder.Eval(Container.DataItem, "ComplianceMandatory") = "True", "/images/yes.png", "~/images/no.png") %>' Style="vertical-align: middle;"/>
        </ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                    <telerik:GridTemplateColumn DataField="CalculationWeightings" UniqueName="CalculationWeightings" HeaderText="Weightings" DataType="System.Int16" ShowSortIcon="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("CalculationWeightings")) %></ItemTemplate>
                        <ItemStyle />
                    </telerik:GridTemplateColumn>  
                </Columns>

                <NestedViewSettings DataSourceID="SqlDataSource2">
                    <ParentTableRelation>
                        <telerik:GridRelationFields DetailKeyField="PasswordStrengthPolicyID" MasterKeyField="PasswordStrengthPolicyID" />
                    </ParentTableRelation>
                </NestedViewSettings>  
            </MasterTableView>

            <GroupingSettings CaseSensitive="false" />

            <ClientSettings AllowColumnsReorder="true" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true" >
                    <Selecting AllowRowSelect="false"/>
                     <Resizing AllowResizeToFit="true" AllowColumnResize="true" AllowRowResize="false" ResizeGridOnColumnResize="false" ClipCellContentOnResize="false" EnableRealTimeResize="false"/>                       
                </ClientSettings>             

            <FilterMenu Skin="Metro" EnableTheming="true">
                    <CollapseAnimation Duration="200" Type="OutQuint" />
                </FilterMenu>

        </telerik:RadGrid>
 <asp:SqlDataSource ID="SqlDataSource2" runat="server" ProviderName="System.Data.SqlClient"
        ConnectionString="<%$ ConnectionStrings:PasswordstateConnectionString %>"
        SelectCommand="SELECT PasswordListID, PasswordList, Description, ImageFileName, PasswordStrengthPolicyID, TreePath FROM [PasswordLists] WHERE (PasswordStrengthPolicyID = @PasswordStrengthPolicyID) AND (Folder = 0) ORDER BY PasswordList">
        <SelectParameters>
            <asp:Parameter Name="PasswordStrengthPolicyID" />
        </SelectParameters>
    </asp:SqlDataSource>
    <div style="margin-top: 8px;">
    <asp:LinkButton runat="server" ID="AddButton" CssClass="stLink" CausesValidation="false" ToolTip="Add a new Password Strength Policy">Add</asp:LinkButton>&nbsp;|&nbsp;
    <div id="GridActions" runat="server" style="display:inline;">
        <telerik:RadComboBox ID="GridActionsComboBox" Skin="Metro" Width="160px" runat="server" AutoPostBack="true" OnClientSelectedIndexChanging="GridActionsIndexChanging">
             <Items>
                <telerik:RadComboBoxItem Text="Grid Layout Actions..." Font-Italic="true"/>
                <telerik:RadComboBoxItem Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />            
                <telerik:RadComboBoxItem Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />          
                <telerik:RadComboBoxItem Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />       
                <telerik:RadComboBoxItem Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />            
                <telerik:RadComboBoxItem Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />            
                <telerik:RadComboBoxItem Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />            
                <telerik:RadComboBoxItem Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />            
            </Items> 
        </telerik:RadComboBox>
    </div>
    </div>
    </div>
            </div>
    </telerik:RadAjaxPanel>
    </div>
    
    </form>
</body>
</html>
