' Stand-in for Telerik's RadTreeView control: only the members that the frame menu calls. It draws
' the nodes as nested lists of links, with the skin as the CSS class name.
Namespace Telerik.Web.UI

    Public Class RadTreeView
        Inherits System.Web.UI.WebControls.WebControl

        Public Property Skin As String
        Public ReadOnly Property Nodes As New List(Of RadTreeNode)

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            ' Here the Skin string alone becomes the class attribute. The Telerik control instead
            ' builds its own class names from the skin and registers that skin's stylesheet, so
            ' CSS written against the real markup will not match.
            writer.AddAttribute(HtmlTextWriterAttribute.Class, Skin)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            RenderNodes(writer, Nodes)
        End Sub

        Private Shared Sub RenderNodes(ByVal writer As HtmlTextWriter, ByVal nodes As List(Of RadTreeNode))
            If nodes.Count = 0 Then Exit Sub
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For Each node As RadTreeNode In nodes
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                If node.NavigateUrl <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Href, node.NavigateUrl)
                If node.Target <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Target, node.Target)
                If Not node.ForeColor.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Color, System.Drawing.ColorTranslator.ToHtml(node.ForeColor))
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                writer.WriteEncodedText(node.Text)
                writer.RenderEndTag()
                RenderNodes(writer, node.Nodes)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub
    End Class

    Public Class RadTreeNode
        Public Property Text As String
        Public Property NavigateUrl As String
        Public Property Target As String
        Public Property ForeColor As System.Drawing.Color
        Public ReadOnly Property Nodes As New List(Of RadTreeNode)
    End Class

End Namespace
