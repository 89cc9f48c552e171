' Stands in for the DOM (document, elements, collections) of the engine behind Mono's WebBrowser. The
' document is its HTML text; an element is the part of that text found by id (or body, html) at each use.
Imports System.Text.RegularExpressions
Imports Mono.WebBrowser.DOM

Public MustInherit Class Node
	Implements INode
	Public Event NodeEvent As NodeEventHandler Implements INode.Click, INode.DoubleClick, INode.KeyDown, INode.KeyPress, INode.KeyUp, INode.MouseDown, INode.MouseEnter, INode.MouseLeave, INode.MouseMove, INode.MouseOver, INode.MouseUp, INode.OnBlur, INode.OnFocus
	Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
	Public ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes
	Public ReadOnly Property ChildNodes As INodeList = New Elems Implements INode.ChildNodes
	Public ReadOnly Property Related As INode Implements INode.FirstChild, INode.LastChild, INode.Next, INode.Parent, INode.Previous
	Public ReadOnly Property LocalName As String Implements INode.LocalName
	Public Property Value As String Implements INode.Value
	Public MustOverride ReadOnly Property Owner As IDocument Implements INode.Owner
	Public MustOverride ReadOnly Property Type As NodeType Implements INode.Type

	Public Sub Handler(name As String, h As [Delegate]) Implements INode.AttachEventHandler, INode.DetachEventHandler
	End Sub

	Public Sub Handler(name As String, h As EventHandler) Implements INode.AttachEventHandler, INode.DetachEventHandler
	End Sub

	Public Sub FireEvent(name As String) Implements INode.FireEvent
	End Sub

	Public Function AppendChild(c As INode) As INode Implements INode.AppendChild, INode.RemoveChild
		Return c
	End Function

	Public Function InsertBefore(a As INode, b As INode) As INode Implements INode.InsertBefore, INode.ReplaceChild
		Return a
	End Function

	Public Function Same(o As Object) As Boolean Implements INode.Equals
		Return Equals(o)
	End Function

	Public Function Hash() As Integer Implements INode.GetHashCode
		Return GetHashCode()
	End Function
End Class

Public Class Elems
	Inherits ArrayList
	Implements IElementCollection

	Private Property ElemItem(i As Integer) As IElement Implements IElementCollection.Item
		Get
			Return CType(Me(i), IElement)
		End Get
		Set(v As IElement)
			Me(i) = v
		End Set
	End Property

	Private Property NodeItem(i As Integer) As INode Implements INodeList.Item
		Get
			Return CType(Me(i), INode)
		End Get
		Set(v As INode)
			Me(i) = v
		End Set
	End Property

	Private Function Hash() As Integer Implements IElementCollection.GetHashCode, INodeList.GetHashCode
		Return GetHashCode()
	End Function
End Class

Public Class Doc
	Inherits Node
	Implements IDocument
	Private ReadOnly _engine As Engine, _calls As New List(Of String), _elems As New Dictionary(Of String, Elem)
	Public Property Html As String = ""
	Public Property Url As String = "about:blank" Implements IDocument.Url
	Public Property Title As String = "" Implements IDocument.Title
	Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
	Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
	Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
	Public ReadOnly Property Window As IWindow Implements IDocument.Window
	Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped

	Public Sub New(engine As Engine)
		_engine = engine
	End Sub

	Public Overrides ReadOnly Property Owner As IDocument
		Get
			Return Me
		End Get
	End Property

	Public Overrides ReadOnly Property Type As NodeType
		Get
			Return NodeType.Document
		End Get
	End Property

	Public ReadOnly Property Body As IElement Implements IDocument.Body
		Get
			Return ElemFor("body", "BODY")
		End Get
	End Property

	Public ReadOnly Property DocumentElement As IElement Implements IDocument.DocumentElement
		Get
			Return ElemFor("html", "HTML")
		End Get
	End Property

	Public Function GetElementById(id As String) As IElement Implements IDocument.GetElementById
		Dim p = Find(id)
		Return If(p Is Nothing, Nothing, ElemFor(id, Regex.Match(Html.Substring(p(0)), "^<(\w+)").Groups(1).Value.ToUpper()))
	End Function

	Private Function ElemFor(key As String, tag As String) As Elem
		If Not _elems.ContainsKey(key) Then _elems(key) = New Elem(Me, key, tag)
		Return _elems(key)
	End Function

	Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
		_calls.Add(script)
		_engine.Repaint()
		Return ""
	End Function

	Public Sub Write(text As String) Implements IDocument.Write
		Replace(Html.Length, Html.Length, text, True)
	End Sub

	''' <summary>Puts v in place of Html[s, e); a whole new page or body also drops the recorded calls.</summary>
	Friend Sub Replace(s As Integer, e As Integer, v As String, keepCalls As Boolean)
		Html = Html.Substring(0, s) & v & Html.Substring(e)
		If Not keepCalls Then _calls.Clear()
		_engine.Repaint()
	End Sub

	''' <summary>Where the element is: {outer start, inner start, inner end, outer end}, or Nothing.</summary>
	Friend Function Find(key As String) As Integer()
		Dim n = Html.Length, k = Regex.Escape(key)
		If key = "html" Then Return {0, 0, n, n}
		Dim m = Regex.Match(Html, If(key = "body", "<body\b[^>]*>", "<(\w+)\b[^>]*?\sid\s*=\s*(?:'" & k & "'|""" & k & """|" & k & "(?=[\s/>]))[^>]*>"), RegexOptions.IgnoreCase)
		If Not m.Success Then Return If(key = "body", {0, 0, n, n}, Nothing)
		Dim s = m.Index + m.Length, e = n, f = n
		If key = "body" Then
			Dim c = Html.LastIndexOf("</body", StringComparison.OrdinalIgnoreCase)
			If c >= s Then e = c : f = Html.IndexOf(">", c) + 1
		ElseIf m.Value.EndsWith("/>") OrElse Regex.IsMatch(m.Groups(1).Value, "^(area|br|col|hr|img|input|link|meta|param)$", RegexOptions.IgnoreCase) Then
			e = s : f = s
		Else
			Dim depth = 1
			For Each t As Match In New Regex("<(/?)" & m.Groups(1).Value & "\b[^>]*>", RegexOptions.IgnoreCase).Matches(Html, s)
				depth += If(t.Groups(1).Value = "", 1, -1)
				If depth = 0 Then e = t.Index : f = t.Index + t.Length : Exit For
			Next
		End If
		Return {m.Index, s, e, f}
	End Function

	''' <summary>The body's text, then the text of each recorded script call.</summary>
	Friend Function ShownText() As String
		Dim p = Find("body")
		Return ToText(Html.Substring(p(1), p(2) - p(1))) & vbLf & vbLf & String.Join(vbLf, _calls.Select(Function(c) ToText(Regex.Replace(c, "^eval \('(.*)'\);$", "$1", RegexOptions.Singleline))))
	End Function

	Friend Shared Function ToText(h As String) As String
		h = Regex.Replace(h, "<(script|style)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
		h = Regex.Replace(h, "<(br|hr|/p|/div|/li|/tr|/h\d)\b[^>]*>", vbLf, RegexOptions.IgnoreCase)
		h = Net.WebUtility.HtmlDecode(Regex.Replace(h, "<[^>]*>", ""))
		Return Regex.Replace(Regex.Replace(h, "[ \t\r\f\u00a0]+", " "), " ?\n[ \n]*", vbLf).Trim()
	End Function

	Public Function NoElement(name As String) As IElement Implements IDocument.CreateElement
		Return Nothing
	End Function

	Public Function NoElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
		Return Nothing
	End Function

	Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
		Return Nothing
	End Function

	Public Function NoElements(tag As String) As IElementCollection Implements IDocument.GetElementsByTagName
		Return New Elems
	End Function

	Public ReadOnly Property Collections As IElementCollection Implements IDocument.Anchors, IDocument.Applets, IDocument.Forms, IDocument.Images, IDocument.Links
		Get
			Return New Elems
		End Get
	End Property

	Public ReadOnly Property Active As IElement Implements IDocument.Active

	Public Property Unused As String Implements IDocument.Domain, IDocument.ActiveLinkColor, IDocument.BackColor, IDocument.Background, IDocument.Charset, IDocument.Cookie, IDocument.ForeColor, IDocument.LinkColor, IDocument.VisitedLinkColor
		Get
			Return ""
		End Get
		Set(v As String)
		End Set
	End Property

	Private Function DocHash() As Integer Implements IDocument.GetHashCode
		Return GetHashCode()
	End Function
End Class

Public Class Elem
	Inherits Node
	Implements IElement
	Private ReadOnly _doc As Doc, _key As String

	Public Sub New(doc As Doc, key As String, tag As String)
		_doc = doc : _key = key : TagName = tag
	End Sub

	Public ReadOnly Property TagName As String Implements IElement.TagName

	Public Overrides ReadOnly Property Owner As IDocument
		Get
			Return _doc
		End Get
	End Property

	Public Overrides ReadOnly Property Type As NodeType
		Get
			Return NodeType.Element
		End Get
	End Property

	Private Function Part(inner As Boolean) As String
		Dim p = _doc.Find(_key)
		If p Is Nothing Then Return ""
		Return If(inner, _doc.Html.Substring(p(1), p(2) - p(1)), _doc.Html.Substring(p(0), p(3) - p(0)))
	End Function

	Private Sub SetPart(inner As Boolean, v As String)
		Dim p = _doc.Find(_key)
		If p IsNot Nothing Then _doc.Replace(p(If(inner, 1, 0)), p(If(inner, 2, 3)), v, _key <> "body" AndAlso _key <> "html")
	End Sub

	Public Property InnerHTML As String Implements IElement.InnerHTML
		Get
			Return Part(True)
		End Get
		Set(v As String)
			SetPart(True, v)
		End Set
	End Property

	Public Property OuterHTML As String Implements IElement.OuterHTML
		Get
			Return Part(False)
		End Get
		Set(v As String)
			SetPart(False, v)
		End Set
	End Property

	Public Property InnerText As String Implements IElement.InnerText
		Get
			Return Doc.ToText(Part(True))
		End Get
		Set(v As String)
			SetPart(True, Net.WebUtility.HtmlEncode(v))
		End Set
	End Property

	Public Property OuterText As String Implements IElement.OuterText
		Get
			Return Doc.ToText(Part(True))
		End Get
		Set(v As String)
			SetPart(False, Net.WebUtility.HtmlEncode(v))
		End Set
	End Property

	Public Function GetElementsByTagName(tag As String) As IElementCollection Implements IElement.GetElementsByTagName
		Return New Elems
	End Function

	Public ReadOnly Property Collections As IElementCollection Implements IElement.All, IElement.Children
		Get
			Return New Elems
		End Get
	End Property

	Public Overloads Function AppendChild(c As IElement) As IElement Implements IElement.AppendChild
		Return c
	End Function

	Public Function GetAttribute(name As String) As String Implements IElement.GetAttribute
		Return If(name = "id" AndAlso TagName <> "BODY" AndAlso TagName <> "HTML", _key, "")
	End Function

	Public Function HasAttribute(name As String) As Boolean Implements IElement.HasAttribute
		Return GetAttribute(name) <> ""
	End Function

	Public Sub SetAttribute(name As String, v As String) Implements IElement.SetAttribute
	End Sub

	Public Sub Blur() Implements IElement.Blur, IElement.Focus
	End Sub

	Public Sub ScrollIntoView(alignWithTop As Boolean) Implements IElement.ScrollIntoView
	End Sub

	Private Function ElemHash() As Integer Implements IElement.GetHashCode
		Return GetHashCode()
	End Function

	Public ReadOnly Property Sizes As Integer Implements IElement.ClientHeight, IElement.ClientWidth, IElement.OffsetHeight, IElement.OffsetLeft, IElement.OffsetTop, IElement.OffsetWidth, IElement.ScrollHeight, IElement.ScrollWidth
	Public Property Position As Integer Implements IElement.ScrollLeft, IElement.ScrollTop, IElement.TabIndex
		Get
			Return 0
		End Get
		Set(v As Integer)
		End Set
	End Property
	Public Property Disabled As Boolean Implements IElement.Disabled
	Public Property Style As String = "" Implements IElement.Style
	Public ReadOnly Property ContentStream As IO.Stream Implements IElement.ContentStream
	Public ReadOnly Property OffsetParent As IElement Implements IElement.OffsetParent
End Class
