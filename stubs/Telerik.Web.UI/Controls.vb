' Stand-in for Telerik UI for ASP.NET AJAX, written for this project's page alone: full postbacks,
' no skins, only the types and members that the page uses.
Namespace Telerik.Web.UI

    ''' <summary>A settings object of the markup: attributes that no job needs are dropped.</summary>
    Public Class SettingsBase
        Implements IAttributeAccessor

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Return Nothing
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
        End Sub
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    ''' <summary>Registers, once for the page, the client event function of the menus and combo boxes and the postback script.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager

        Private Const ClientEventScript As String =
            "function radClientEvent(element, handler, text, value) {" &
            " var args = { cancel: false, set_cancel: function (c) { this.cancel = c; }," &
            " get_item: function () { return { get_text: function () { return text; }, get_value: function () { return value; } }; } };" &
            " var sender = { findItemByValue: function () { return { close: function () {" &
            " element.querySelectorAll('ul ul').forEach(function (g) { g.style.display = 'none'; }); } }; } };" &
            " if (handler) window[handler](sender, args);" &
            " return !args.cancel; }"

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.RegisterClientScriptBlock(GetType(RadScriptManager), "radClientEvent", ClientEventScript, True)
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub
    End Class

    ''' <summary>Keeps its AJAX settings and renders nothing: every request is a full postback.</summary>
    <ParseChildren(True)>
    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New ArrayList

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSetting
        Inherits SettingsBase

        Public ReadOnly Property UpdatedControls As New ArrayList
    End Class

    Public Class AjaxUpdatedControl
        Inherits SettingsBase
    End Class

End Namespace

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class

End Namespace
