' Stand-in for Telerik.Web.UI's RadComboBox, written from this project's callers alone. It
' renders its items as a select; with AutoPostBack a change calls OnClientSelectedIndexChanging
' in the browser, then posts back, and the postback raises SelectedIndexChanged.

Namespace Telerik.Web.UI

    Public Class RadComboBoxItem
        Inherits WebControl

        Public Property Text As String
        Public Property Value As String
        Public Property ImageUrl As String
    End Class

    ''' <summary>
    ''' These arguments carry nothing, unlike Telerik's, which give the new and old text and value
    ''' of the selection.
    ''' </summary>
    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String
        Public ReadOnly Property Items As New List(Of RadComboBoxItem)()

        Private Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        ' An item without a Value answers its Text.
        Private Shared Function ValueOf(item As RadComboBoxItem) As String
            Return If(String.IsNullOrEmpty(item.Value), item.Text, item.Value)
        End Function

        Public Property SelectedValue As String
            Get
                Return ValueOf(Items(SelectedIndex))
            End Get
            Set(value As String)
                SelectedIndex = Items.FindIndex(Function(item) ValueOf(item) = value)
            End Set
        End Property

        ''' <summary>
        ''' A native select is rendered here, unlike Telerik, which draws its own input and
        ''' drop-down list.
        ''' </summary>
        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ClientScripts.Register(Page)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute("data-selected", SelectedIndex.ToString())
            If AutoPostBack Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, String.Format("RadComboBox_change(this, '{0}', function () {{ {1}; }});", OnClientSelectedIndexChanging, Page.ClientScript.GetPostBackEventReference(Me, "")))
            End If
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For index As Integer = 0 To Items.Count - 1
                Dim item As RadComboBoxItem = Items(index)
                writer.Write("<option value=""{0}"" data-value=""{1}""{2}{3}>{4}</option>", index, HttpUtility.HtmlAttributeEncode(item.Value),
                             If(index = SelectedIndex, " selected=""selected""", ""), If(item.Font.Italic, " style=""font-style: italic;""", ""), HttpUtility.HtmlEncode(item.Text))
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As Integer = CInt(postCollection(postDataKey))
            If posted = SelectedIndex Then Return False
            SelectedIndex = posted
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs())
        End Sub

    End Class

End Namespace
