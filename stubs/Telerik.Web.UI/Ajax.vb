' Stand-in for the rest of Telerik.Web.UI that this project calls: the script and ajax managers,
' the ajax panel, the code block and the skin registrar, written from the callers alone. A full
' postback stands in for every partial update.

Namespace Telerik.Web.UI

    Public Enum AnimationType
        OutQuint
    End Enum

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    ' ScriptManager.RegisterStartupScript writes only where the page holds a ScriptManager.
    Public Class RadScriptManager
        Inherits ScriptManager

        Public Sub New()
            EnablePartialRendering = False
        End Sub
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)()
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)()

        ' Shows the message in the browser's alert once the page is drawn again. Backslashes stay
        ' as they are, so that "\n" in the message breaks the line.
        Public Sub Alert(message As String)
            Dim text As String = message.Replace("'", "\'").Replace(vbCr, "").Replace(vbLf, "\n").Replace("</", "<\/")
            Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "Alert", "alert('" & text & "');", True)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    ' The browser side of RadMenu and RadComboBox, registered once a page.
    Friend Module ClientScripts

        Private Const Script As String = "
function RadMenu_toggle(link) {
    var group = link.nextSibling;
    group.style.display = group.style.display == 'none' ? 'block' : 'none';
    return false;
}
function RadMenu_item(li) {
    return {
        get_text: function () { return li.firstChild.textContent; },
        close: function () { var group = li.querySelector('ul'); if (group) group.style.display = 'none'; }
    };
}
function RadMenu_click(link, handler, postBack) {
    var menu = link.closest('div'), cancelled = false;
    var sender = { findItemByValue: function (value) {
        var items = menu.querySelectorAll('li');
        for (var i = 0; i < items.length; i++) if (items[i].getAttribute('data-value') == value) return RadMenu_item(items[i]);
        return null;
    } };
    var eventArgs = { get_item: function () { return RadMenu_item(link.parentNode); }, set_cancel: function (cancel) { cancelled = cancel; } };
    if (handler) window[handler](sender, eventArgs);
    if (!cancelled) postBack();
    return false;
}
function RadComboBox_change(select, handler, postBack) {
    var option = select.options[select.selectedIndex], cancelled = false;
    var item = { get_index: function () { return option.index; }, get_value: function () { return option.getAttribute('data-value'); }, get_text: function () { return option.text; } };
    var eventArgs = { get_item: function () { return item; }, set_cancel: function (cancel) { cancelled = cancel; } };
    if (handler) window[handler](select, eventArgs);
    if (cancelled) select.selectedIndex = select.getAttribute('data-selected');
    else postBack();
}
"

        Sub Register(page As Page)
            page.ClientScript.RegisterClientScriptBlock(GetType(ClientScripts), "Telerik", Script, True)
        End Sub

    End Module

End Namespace

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, resourceName As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, resourceName)
        End Function
    End Class

End Namespace
