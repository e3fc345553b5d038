' Lists password strength policies in a grid where a security admin can add, edit or delete them
' and save the grid layout. The first request checks the session status, sets the page styling,
' loads the saved grid settings for the session's screen resolution, and redirects away if the
' security admin role check fails. When the session flags a passive node, adding, grid actions and
' deleting are all disabled. The grid gets its rows through NeedDataSource. ItemDataBound stores
' each row's policy ID on that row's menu, and RadMenu1_ItemClick reads it back to delete the
' policy.
Imports System.Web.UI.Page
Imports System.Web.SessionState
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Telerik.Web.UI
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Passwordstate


Public Class admin_pstrength_Default
Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "System Generated Code"

    Protected WithEvents litHead As System.Web.UI.WebControls.Literal
    Protected WithEvents RadCodeBlock1 As Telerik.Web.UI.RadCodeBlock
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents RadScriptManager1 As Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Telerik.Web.UI.RadAjaxManager
    Protected WithEvents Image2 As System.Web.UI.WebControls.Image
    Protected WithEvents RadGrid1 As Telerik.Web.UI.RadGrid
    Protected WithEvents SqlDataSource2 As System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents AddButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents GridActionsComboBox As Telerik.Web.UI.RadComboBox
    Protected WithEvents GridActions As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MainPanel As Telerik.Web.UI.RadAjaxPanel
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#End Region

#Region "Page Events"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Postbacks skip this block, so the settings load and the role check run only on the
        ' initial request.
        If Not Page.IsPostBack Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine + Common.ReturnCSSStyling()

            GridSetting.LoadGridSettings("PasswordStrength", CType(Session("ScreenResolution"), String), RadGrid1)

            If Not SecurityAdmin.QueryIfSecurityAdminRole("PS Password Strength Policies") Then
                ' Passing True ends the response here, so none of the later setup runs for a user
                ' without the role.
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            ' A passive node gets a read-only view: the add link loses its client handler and
            ' takes the disabled style.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
                AddButton.Enabled = False
                AddButton.OnClientClick = Nothing
                AddButton.CssClass = "stLink_Disabled"
            End If

        End If

    End Sub

#End Region

#Region "Event Handlers"

    Protected Sub RadGrid1_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditPolicy" Then
            Response.Redirect("edit.aspx?passwordstrengthpolicyid=" & e.CommandArgument)
        End If

    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged( ByVal sender As Object, ByVal e As RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim gridActionSelection As String = GridActionsComboBox.SelectedValue

        ' "0" turns paging off to show every row. "Save" keeps the current page size. Any other
        ' value is read as rows per page, so "25" turns paging on with 25 rows.
        If gridActionSelection = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf gridActionSelection = "Save" Then
            gridActionSelection = RadGrid1.PageSize ' just pass the current page size, so it doesn't change anything
        Else
            RadGrid1.AllowPaging = True
            RadGrid1.PageSize = CType(gridActionSelection, Integer)
        End If

        ' Uses the same key and resolution pair as Page_Load, so the saved layout comes back on
        ' the next visit. In the "0" case the stored size is 0.
        GridSetting.SaveGridSettings("PasswordStrength", CType(Session("ScreenResolution"), String), RadGrid1, CType(gridActionSelection, Integer))
        ' Returns to the first page, since the old page index may be past the last page after the
        ' size changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Puts the prompt back so the same action can be chosen again and still raise the event.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim script As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", script, True)

    End Sub

    ''' <summary>
    ''' The item value holds the policy ID set in ItemDataBound. Splitting on ¿ and taking the first
    ''' part gives the whole ID when no separator is present, so "7" deletes policy 7.
    ''' </summary>
    Protected Sub RadMenu1_ItemClick( ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)

        Dim arrMenuItemValue() As String = e.Item.Value.Split("¿"c)
        Dim menuItemSelected As String = e.Item.Text

        If menuItemSelected = "Delete Policy" Then
            PasswordStrengthPolicy.DeletePasswordStrengthPolicy(CType(arrMenuItemValue(0), Int32))
            RadGrid1.Rebind()
        End If

    End Sub

    Protected Sub RadGrid1_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles RadGrid1.ItemDataBound
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
            Dim actionsMenu As RadMenu = CType(e.Item.FindControl("RadMenu1"), RadMenu)
            ' DataKeyValues is indexed by the row's ItemIndex. This only works if
            ' PasswordStrengthPolicyID is one of the grid's data key names.
            Dim dataItemHashTable As Hashtable = CType(CType(e.Item, Telerik.Web.UI.GridDataItem).OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)
            Dim menuItemValue As String = dataItemHashTable.Item("PasswordStrengthPolicyID").ToString()
            actionsMenu.FindItemByText("Delete Policy").Value = menuItemValue

            ' The policy with ID 1 can never be deleted from this menu.
            If menuItemValue = "1" Then ' temporary fix 
                actionsMenu.FindItemByText("Delete Policy").Enabled = False
            End If

            If Session("PassiveNode") = True Then
                actionsMenu.FindItemByText("Delete Policy").Enabled = False
            End If
        End If
    End Sub

    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object,ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        ' Rebind calls this handler, so the grid is queried again after a layout save or a delete.
        RadGrid1.DataSource = PasswordStrengthPolicy.QueryPasswordStrengthPolicy("")
    End Sub

    Protected Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Response.Redirect("add.aspx")
    End Sub

    ''' <summary>
    ''' Maps a compliance level to a label. The Case values are integers, so a numeric string such
    ''' as "2" matches and gives "Average". A number outside 0 to 4 returns an empty string.
    ''' </summary>
    Protected Function GetPasswordStrengthText(PasswordStrengthCompliance As String) As String

        Dim passwordStrength As String = ""

        Select Case PasswordStrengthCompliance
            Case 0
                passwordStrength = "Very Poor"
            Case 1
                passwordStrength = "Weak"
            Case 2
                passwordStrength = "Average"
            Case 3
                passwordStrength = "Strong"
            Case 4
                passwordStrength = "Excellent"
        End Select

        Return passwordStrength

    End Function

    Protected Sub RadGrid1_PreRender(sender As Object, e As EventArgs) Handles RadGrid1.PreRender

        ' A nested view whose Label1 is empty has nothing to show, so the expand control in its
        ' parent row's ExpandColumn is removed.
        For Each nestedGridItem As GridNestedViewItem In RadGrid1.MasterTableView.GetItems( GridItemType.NestedView )

            Dim policyIDLabel As Label = CType(nestedGridItem.FindControl("Label1"), Label)

            If policyIDLabel.Text = "" Then
                Dim item As GridDataItem = nestedGridItem.ParentItem
                Dim cell As TableCell = item("ExpandColumn")
                cell.Controls.Clear()
            End If

        Next

    End Sub

#End Region

End Class
