' Stand-in for Telerik UI for ASP.NET AJAX: the menu and combo box of this project's page.
Namespace Telerik.Web.UI

    <ParseChildren(True)>
    Public Class RadMenu
        Inherits Panel
        Implements IPostBackEventHandler

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

        Public ReadOnly Property Items As New ArrayList
        Public Property OnClientItemClicking As String

        ''' <summary>Every item of the tree, depth first: the postback argument is an index into it.</summary>
        Private Function AllItems(Optional group As ArrayList = Nothing) As List(Of RadMenuItem)
            Dim list As New List(Of RadMenuItem)
            For Each item As RadMenuItem In If(group, Items)
                list.Add(item)
                list.AddRange(AllItems(item.Items))
            Next
            Return list
        End Function

        Public Function FindItemByText(text As String) As RadMenuItem
            Return AllItems().Find(Function(item) item.Text = text)
        End Function

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim item = AllItems()(CInt(eventArgument))
            If item.Enabled Then RaiseEvent ItemClick(Me, New RadMenuEventArgs With {.Item = item})
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderGroup(writer, Items, AllItems())
        End Sub

        ''' <summary>An item with sub-items opens them; any other enabled item calls the client handler, then posts back.</summary>
        Private Sub RenderGroup(writer As HtmlTextWriter, group As ArrayList, all As List(Of RadMenuItem))
            ' In this stub sub-items open on click, while Telerik's RadMenu opens them on hover
            ' unless ClickToOpen is set.
            writer.Write(If(group Is Items, "<ul>", "<ul style=""display: none"">"))
            For Each item As RadMenuItem In group
                Dim click = If(item.Items.Count > 0, "var g = this.nextElementSibling.style; g.display = g.display ? '' : 'none';",
                    If(Not item.Enabled, "", String.Format("if (radClientEvent(this.closest('div'), '{0}', '{1}', '{2}')) {{ {3} }}",
                        OnClientItemClicking, HttpUtility.JavaScriptStringEncode(item.Text), HttpUtility.JavaScriptStringEncode(item.Value),
                        If(item.PostBack, Page.ClientScript.GetPostBackEventReference(Me, CStr(all.IndexOf(item))), ""))))
                writer.Write("<li><a onclick=""{0}"" style=""color: {1}"">{2}{3}</a>", HttpUtility.HtmlAttributeEncode(click), If(item.Enabled, "inherit", "gray"),
                    If(item.ImageUrl = "", "", "<img src=""" & ResolveClientUrl(item.ImageUrl) & """ />"), HttpUtility.HtmlEncode(item.Text))
                If item.Items.Count > 0 Then RenderGroup(writer, item.Items, all)
                writer.Write("</li>")
            Next
            writer.Write("</ul>")
        End Sub
    End Class

    Public Class RadMenuItem
        Inherits SettingsBase

        Public Property Text As String = ""
        Public Property Value As String = ""
        Public Property ImageUrl As String = ""
        Public Property Enabled As Boolean = True
        Public Property PostBack As Boolean = True
        Public ReadOnly Property Items As New ArrayList
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public Property Item As RadMenuItem
    End Class

    <ParseChildren(True)>
    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public ReadOnly Property Items As New ArrayList
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String

        ''' <summary>
        ''' SelectedIndex is private here, while Telerik's RadComboBox exposes it publicly.
        ''' </summary>
        Private Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Public Property SelectedValue As String
            Get
                Return Items(SelectedIndex).Value
            End Get
            Set(value As String)
                For index = 0 To Items.Count - 1
                    If Items(index).Value = value Then SelectedIndex = index
                Next
            End Set
        End Property

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim before = SelectedIndex
            SelectedValue = postCollection(postDataKey)
            Return SelectedIndex <> before
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
        End Sub

        ''' <summary>A select whose change calls the client handler, then posts back unless it was cancelled.</summary>
        Protected Overrides Sub Render(writer As HtmlTextWriter)
            AddAttributesToRender(writer)
            writer.AddAttribute("name", UniqueID)
            writer.AddAttribute("onchange", String.Format("if (radClientEvent(this, '{0}', this.options[this.selectedIndex].text, this.value)) {{ {1} }} else {{ this.selectedIndex = {2}; }}",
                OnClientSelectedIndexChanging, If(AutoPostBack, Page.ClientScript.GetPostBackEventReference(Me, ""), ""), SelectedIndex))
            ' This renders a plain select element instead of Telerik's own drop-down, so item
            ' ImageUrl values are never shown.
            writer.RenderBeginTag("select")
            For index = 0 To Items.Count - 1
                writer.Write("<option value=""{0}""{1}>{2}</option>", HttpUtility.HtmlAttributeEncode(Items(index).Value),
                    If(index = SelectedIndex, " selected=""selected""", ""), HttpUtility.HtmlEncode(Items(index).Text))
            Next
            writer.RenderEndTag()
        End Sub
    End Class

    Public Class RadComboBoxItem
        Inherits SettingsBase

        Private itemValue As String

        Public Property Text As String
        Public Property ImageUrl As String

        Public Property Value As String
            Get
                Return If(itemValue, Text)
            End Get
            Set(value As String)
                itemValue = value
            End Set
        End Property
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
