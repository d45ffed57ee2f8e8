' Extension methods over LINQ to XML that build HTML-style trees, read them by name or slash path,
' serialize them to strings, XmlDocument, DataSet or HTTP responses, and sign or verify XML with
' RSA keys. Builder calls funnel into AddElement(XContainer, XElement), which unwraps divs
' carrying the class "skipDiv". Attribute writes go through AddAttribute(String, Object), which
' replaces an existing attribute. Attribute reads go through AttributeInsenstive. Before output,
' serializers run FixScripts and clear the DOCTYPE internal subset, both of which mutate the
' document. The module-level DicNonEmptyTags list decides which tags InitNotEmptyTag keeps from
' self-closing.
Imports System.Net
Imports System.Net.Http
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Web.HttpUtility
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports Sydadex.Sql

''' <summary>
''' Clase de extensión para XDocument
''' </summary>
Public Module ExtensionesDeXDocument

	''' <summary>
	''' Inyecta el esquema de documentación para asegurarse que el XML es parseable en el lado del cliente, 
	''' evitando el crash de XslCompiledTransform al no encontrar el namespace del esquema de parseo
	''' </summary>
	<Extension()> _
	Public Sub SetSchemaLocation(ByVal xdoc As XDocument, uriSchema As Uri)
		' The xmlns:xsi declaration is added before the schema attribute so that the attribute
		' serializes with the xsi prefix. Calling this twice on the same root throws, because
		' XElement.Add rejects a duplicate attribute name.
		Dim xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
		xdoc.Root.Add(New XAttribute(XNamespace.Xmlns + "xsi", xsi.NamespaceName))
		xdoc.Root.Add(New XAttribute(xsi + "noNamespaceSchemaLocation", uriSchema.AbsoluteUri))
	End Sub

#Region "Head"
	<Extension()> _
	Public Function Body(ByVal xdoc As XDocument) As XElement
		' DescendantsNamed searches at any depth below the root. SingleOrDefault gives Nothing
		' when no body exists and throws when there is more than one.
		Return xdoc.Root.DescendantsNamed("body").SingleOrDefault
	End Function

	<Extension()> _
	Public Function Head(ByVal xdoc As XDocument) As XElement
		Return xdoc.Root.DescendantsNamed("head").SingleOrDefault
	End Function

	<Extension()> _
	Public Function Title(ByVal xdoc As XDocument) As XElement
		' Returns Nothing when there is no head, so callers must check for Nothing before touching
		' the title.
		Dim headElement As XElement = Head(xdoc)
		If headElement Is Nothing Then
			Return Nothing
		Else
			Return headElement.DescendantsNamed("title").SingleOrDefault
		End If
	End Function

	<Extension()> _
	Public Function StylesheetAttributes(ByVal head As XElement) As IEnumerable(Of XAttribute)
		' Each child node of head is cast to XElement. The query keeps link elements whose rel
		' attribute is exactly "stylesheet" and maps each one to its href attribute, found through
		' the name-insensitive lookup.
		Return head.Nodes.Select(Function(link) CType(link, XElement)).
			Where(Function(link) link.LocalName.EsEquivalente("link") AndAlso CStr(link.GetAttribute("rel")) = "stylesheet").
			Select(Function(link) link.GetAttributeByName("href")).SkipNulls
	End Function
#End Region

#Region "AddElement"
	<Extension()> _
	Public Function AddElement(ByVal xdoc As XDocument, ByVal nuevo As XElement) As XElement
		' An XDocument accepts a single root element, so this overload works only while the
		' document has no root yet.
		xdoc.Add(nuevo)
		Return nuevo
	End Function

	<Extension()> _
	Public Function AddDivWithId(ByVal xdoc As XContainer, ByVal id As String) As XElement
		' AddId ignores a null or empty id, so the div is then added without an id attribute.
		Dim node As XElement = xdoc.AddDiv
		node.AddId(id)
		Return node
	End Function

	<Extension()> _
	Public Function AddDiv(ByVal xdoc As XContainer, Optional ByVal className As String = Nothing) As XElement
		Dim div As New XElement("div")
		' The empty string content makes the div serialize with an explicit end tag instead of
		' <div/>, the same effect NotEmptyTag gives other tags.
		div.Add("")
		' The div goes through the XContainer overload and is inserted first. The class is then
		' set on that inserted node.
		Dim node As XElement = xdoc.AddElement(div)
		If className IsNot Nothing Then
			node.AddClass(className)
		End If
		Return node
	End Function

	<Extension()> _
	Public Function AddElement(ByVal xdoc As XContainer, ByVal nuevo As String) As XElement
		' The string becomes an XName with no namespace, unlike AddElement(XElement, String),
		' which inherits the parent's namespace.
		Return xdoc.AddElement(New XElement(nuevo))
	End Function

	<Extension()> _
	Public Function GetDescendants(ByVal xdoc As XContainer, ByVal Name As String) As IEnumerable(Of XElement)
		' Matches on local name alone at any depth, ignoring namespaces.
		Return xdoc.Descendants.Where(Function(n) n.Name.LocalName.EsIgualA(Name))
	End Function

	''' <summary>
	''' Borra el elemento con nombre name del xContainer y añade un reemplazo
	''' </summary>
	''' <param name="name">Nombre de la etiqueta a borrar</param>
	''' <param name="element">Nuevo nodo a añadir al borrar el anterior. Si null o vacío lo borra simplemente</param>
	<Extension()> _
	Public Sub ReplaceElement(ByVal xdoc As XContainer, ByVal name As String, ByVal element As XElement)
		' A Nothing element becomes the array {Nothing}, which the other overload treats as
		' remove-only.
		ReplaceElement(xdoc, name, {element})
	End Sub

	''' <summary>
	''' Borra el elemento con nombre name del xContainer y añade un reemplazo
	''' </summary>
	''' <param name="name">Nombre de la etiqueta a borrar</param>
	''' <param name="elements">Nuevo nodo a añadir al borrar el anterior. Si null o vacío lo borra simplemente</param>
	<Extension()> _
	Public Sub ReplaceElement(ByVal xdoc As XContainer, ByVal name As String, ByVal elements As IEnumerable(Of XElement))
		' The matches are materialized first because the loop removes nodes, and removing nodes
		' while a lazy Descendants query runs would break it.
		Dim ListNodes As List(Of XElement) = GetDescendants(xdoc, name).ToList
		For Each node In ListNodes
			' If elements is Nothing or holds only Nothing entries, each match is just removed.
			If Not EmptyIfNull(elements).SkipNulls.IsEmpty Then
				' Every match except the last gets copies, made by serializing each replacement
				' with ToXml and re-parsing it. The last match receives the original instances.
				' Example: three <x> nodes and {y} give two re-parsed copies of y, then y itself
				' after the third x. The copies pass through ToXml's FixScripts and string
				' post-processing.
				If node IsNot ListNodes.Last Then
					node.AddAfterSelf(elements.Select(Function(e) ToXml(e).ToXElements.Single))
				Else
					node.AddAfterSelf(elements)
				End If
			End If
			node.Remove()
		Next
	End Sub

#Region "Head"
	<Extension()> _
	Public Function AddStylesheet(ByVal head As XElement, url As Uri) As XElement
		' Resolves to AddElement(XElement, String), so the link inherits head's namespace. href
		' takes url.ToString.
		Dim elem As XElement = head.AddElement("link")
		elem.AddAttribute("href", url.ToString)
		elem.AddAttribute("rel", "stylesheet")
		Return elem
	End Function

	<Extension()> _
	Public Function AddScript(ByVal head As XElement, url As Uri) As XElement
		Dim elem As XElement = head.AddElement("script")
		elem.AddAttribute("src", url.ToString)
		' "script" is in DicNonEmptyTags, so the element gets empty content and is written as
		' <script ...></script>.
		elem.InitNotEmptyTag
		Return elem
	End Function
#End Region

	<Extension()>
	Public Function CopyAttributes(item As XElement, attributes As IEnumerable(Of XAttribute)) As XElement
		' Attributes are copied by local name only, so namespaces are dropped. A same-named
		' attribute already on item is replaced, and a Nothing list copies nothing.
		For Each att In EmptyIfNull(attributes)
			item.AddAttribute(att.Name.LocalName, att.Value)
		Next
		Return item
	End Function

	<Extension()> _
	Public Function AddElement(ByVal element As XContainer, ByVal nuevo As XElement, ns As XNamespace) As XElement
		' Rebuilds nuevo in namespace ns, carrying over only its local name and attributes. An
		' element with child elements throws NotImplementedException.
		If nuevo Is Nothing Then Return Nothing

		If Not nuevo.Elements.EmptyIfNull.IsEmpty Then
			Throw New NotImplementedException
		Else
			Dim res As New XElement(ns + nuevo.Name.LocalName)
			res.CopyAttributes(nuevo.Attributes)
			element.Add(res)
			Return res
		End If
	End Function

	<Extension()> _
	Public Function AddElement(ByVal element As XContainer, ByVal nuevo As XElement) As XElement
		If nuevo IsNot Nothing Then
			' A div with class skipDiv acts as a transparent wrapper. Its child elements move into
			' the target one by one through this same method, so nested skipDivs flatten too. Its
			' data-* attributes move onto the target, and everything else on the wrapper is left
			' behind.
			If nuevo.LocalName = "div" AndAlso nuevo.IsClass("skipDiv") Then
				' ToList snapshots the children and attributes so they can be removed from the
				' wrapper while iterating.
				For Each subnode As XElement In nuevo.Elements.ToList
					subnode.Remove()
					element.AddElement(subnode)
				Next
				For Each subnode As XAttribute In nuevo.Attributes.ToList
					If subnode.Name.ToString.StartsWith("data-") Then
						subnode.Remove()
						element.Add(subnode)
					End If
				Next
			Else
				element.Add(nuevo)
			End If
		End If
		' For a skipDiv this returns the emptied wrapper, which is not in the tree. For Nothing it
		' returns Nothing.
		Return nuevo
	End Function
#End Region

	<Extension()> _
	Public Function AddElement(ByVal element As XContainer, ByVal nuevo As XName) As XElement
		' Keeps whatever namespace the given XName carries.
		Return element.AddElement(New XElement(nuevo))
	End Function

	<Extension()> _
	Public Function AddText(ByVal element As XElement, ByVal texto As String) As XElement
		If texto IsNot Nothing Then
			' The text is encoded by HtmlEncode and added as an XRaw node. Nothing adds nothing
			' but still returns element for chaining.
			element.Add(New XRaw(texto.HtmlEncode()))
		End If
		Return element
	End Function

	<Extension()> _
	Public Function AddScript(ByVal element As XElement, ByVal code As String) As XScript
		' Null or empty code adds no node and returns Nothing, so callers must not chain on the
		' result.
		If String.IsNullOrEmpty(code) Then Return Nothing
		' The code passes through TrimAllWhitespace and then AddInitialAndFinalCrLf before being
		' wrapped in an XScript node.
		Dim script As New XScript(code.TrimAllWhitespace.AddInitialAndFinalCrLf)
		element.Add(script)
		Return script
	End Function

	<Extension()> _
	Public Function AddSpan(ByVal element As XElement, ByVal content As String) As XElement
		' Creates the span and then fills it. A Nothing content leaves an empty span.
		Dim span As XElement = element.AddSpan
		span.AddText(content)
		Return span
	End Function

	<Extension()> _
	Public Function AddSpan(ByVal element As XElement) As XElement
		Return element.AddElement("span")
	End Function

	<Extension()> _
	Public Function AddAnchor(ByVal element As XElement, ByVal text As String, href As String) As XElement
		' Chains anchor creation, text and href. A Nothing text or href is simply skipped.
		Return element.AddElement("a").AddText(text).AddAttributeIfNotNull("href", href)
	End Function

	<Extension()> _
	Public Function AddElement(ByVal element As XElement, ByVal name As String) As XElement
		' name works as a small selector: space-separated levels nest, and "tag.class" also adds a
		' class. Example: "ul li.active" on a div adds div/ul/li with class="active" and returns
		' the li. For "a.b.c" the tag is a and the class is c. Every new level takes element's
		' namespace. A null or empty name returns element unchanged.
		Dim parent As XElement = element
		If Not String.IsNullOrEmpty(name) Then
			Dim ns = element.Name.Namespace
			For Each level In name.Split(" ")
				Dim lv = level.Split(".").First
				parent = parent.AddElement(New XElement(ns + lv))
				If level.Contains(".") Then
					parent.AddClass(level.Split(".").Last)
				End If
			Next
		End If
		Return parent
	End Function
	<Extension()> _
	Public Function AddElementIfNotNull(ByVal element As XElement, ByVal name As String, ByVal content As Object) As XElement
		If content IsNot Nothing Then
			' Content Nothing adds nothing and returns Nothing. The element is created in no
			' namespace and name is not parsed as a selector.
			Return element.AddElement(New XElement(name, content))
		Else
			Return Nothing
		End If
	End Function
	<Extension()> _
	Public Function AddElement(ByVal element As XElement, ByVal name As String, ByVal content As Object) As XElement
		' Same as above without the Nothing check, so Nothing content yields an empty element.
		Return element.AddElement(New XElement(name, content))
	End Function

#Region "AddAttibute"

	<Extension()> _
	Public Function AttributesNames(ByVal names As IEnumerable(Of [Enum])) As IEnumerable(Of String)
		' ToList evaluates the names at once rather than lazily.
		Return names.Select(Function(e) e.AttributeName).ToList
	End Function

	<Extension()> _
	Public Function AttributeName(ByVal name As [Enum]) As String
		' The Description text wins when present. Example: a member Foo with no description yields
		' "Foo".
		Dim res As String = name.DescriptionAttribute
		If String.IsNullOrEmpty(res) Then
			res = name.ToString
		End If
		Return res
	End Function

	<Extension()> _
	Public Function AddAttribute(ByVal element As xElement, ByVal name As [Enum]) As XElement
		' Writes a boolean-style attribute whose value equals its name, as in disabled="disabled".
		Return element.AddAttribute(name.AttributeName, name.AttributeName)
	End Function

	<Extension()> _
	Public Function AddAttribute(ByVal element As xElement, ByVal name As [Enum], ByVal value As Object) As XElement
		Return element.AddAttribute(name.AttributeName, value)
	End Function

	<Extension()> _
	Public Function AddAttributeIfNotNull(ByVal element As xElement, ByVal name As String, ByVal value As Object) As XElement
		If value IsNot Nothing Then
			' Nothing leaves the element untouched instead of removing an existing attribute.
			Return element.AddAttribute(name, value)
		Else
			Return element
		End If
	End Function

	<Extension()> _
	Public Function AddAttribute(ByVal element As xElement, ByVal name As String, ByVal value As Object) As XElement
		If value IsNot Nothing Then
			' A Nothing value is a no-op. The value object is formatted by the XAttribute
			' constructor, so True is written as "true". Any existing attribute of that name is
			' removed first, because Add throws on a duplicate name.
			Dim att As New xAttribute(name, value)
			element.RemoveAttributeIfExists(name)
			element.Add(att)
		End If
		Return element
	End Function
#End Region

#Region "HasAttribute"
	<Extension()> _
	Public Function HasAttribute(ByVal element As XNode, ByVal name As String) As Boolean
		' Non-element nodes always report False.
		Return (TypeOf (element) Is XElement AndAlso HasAttribute(element.Cast(Of XElement), name))
	End Function
	<Extension()> _
	Public Function HasAttribute(ByVal element As XElement, ByVal name As InternalAttributeNames) As Boolean
		' Resolves the enum through AttributeName, so a Description on the member takes precedence
		' over its identifier.
		Return AttributeInsenstive(element, AttributeName(name)) IsNot Nothing
	End Function
	<Extension()> _
	Public Function HasAttribute(ByVal element As XElement, ByVal name As CommonAttributeNames) As Boolean
		Return AttributeInsenstive(element, AttributeName(name)) IsNot Nothing
	End Function

	<Extension()> _
	Public Function HasAttribute(ByVal element As XElement, ByVal name As String) As Boolean
		' Same lookup as GetAttributeByName, reduced to a presence test.
		Return AttributeInsenstive(element, name) IsNot Nothing
	End Function
#End Region

	<Extension()> _
	Public Function GetAttributeByName(ByVal element As XElement, ByVal name As String) As XAttribute
		' Returns the XAttribute itself, or Nothing, rather than its value.
		Return AttributeInsenstive(element, name)
	End Function

	<Extension()> _
	Public Function GetIdAttribute(ByVal element As XElement) As String
		' Reads "id" through GetAttribute.
		Return element.GetAttribute("id")
	End Function

	<Extension()> _
	Public Sub AddMeta(ByVal element As XElement, name As String, content As String)
		' The meta element is appended with plain Add, bypassing the skipDiv handling. A Nothing
		' name or content leaves that attribute out.
		Dim meta As New XElement("meta")
		meta.AddAttribute("name", name)
		meta.AddAttribute("content", content)
		element.Add(meta)
	End Sub

	<Extension()> _
	Public Function AttributeInsenstive(ByVal element As XElement, ByVal name As String) As XAttribute
		' Returns the first attribute whose local name matches by EsEquivalente, ignoring
		' namespaces, or Nothing.
		Return element.Attributes.Where(Function(att) att.Name.LocalName.EsEquivalente(name)).FirstOrDefault
	End Function

	<Extension()> _
	Public Function GetAttributeValue(ByVal element As XElement, ByVal name As [Enum]) As String
		' The enum is resolved through AttributeName before the string lookup.
		Return element.GetAttributeValue(name.AttributeName)
	End Function

	<Extension()> _
	Public Function GetAttributeValue(ByVal element As XElement, ByVal name As String) As String
		Dim att As XAttribute = AttributeInsenstive(element, name)
		' A missing attribute yields Nothing, not an empty string.
		Return If(att Is Nothing, Nothing, att.Value)
	End Function

	<Extension()> _
	Public Function GetChildValue(ByVal element As XElement, ByVal name As String) As String
		' A missing child yields Nothing.
		Dim child As XElement = element.GetChild(name)
		Return If(child Is Nothing, Nothing, child.Value)
	End Function

	<Extension()> _
	Public Function AttributeValue(ByVal element As XElement, ByVal name As CommonAttributeNames) As String
		' Uses name.ToString, not AttributeName, so a Description on the member is not consulted
		' here, unlike in HasAttribute.
		Return element.GetAttributeValue(name.ToString)
	End Function

	<Extension()> _
	Public Function AttributeValue(Of TEnum)(ByVal element As XElement, ByVal name As CommonAttributeNames) As TEnum
		' A missing attribute short-circuits through ?. to Nothing, which becomes the default
		' value of TEnum.
		Return element.AttributeValue(name)?.ToEnum(GetType(TEnum), Nothing)
	End Function

	<Extension()> _
	Public Function AddId(ByVal element As XElement, ByVal id As String) As XElement
		' Both conditions are evaluated. A null or empty id, or a Nothing element, changes nothing
		' and returns element.
		If Not String.IsNullOrEmpty(id) And element IsNot Nothing Then
			element.AddAttribute("id", id)
		End If
		Return element
	End Function

	<Extension()> _
	Public Function AddClass(ByVal element As XElement, ByVal value As String) As XElement
		' Appends the value space-separated unless IsClass already finds it. Example: class="a"
		' plus "b" gives "a b", and adding "a" again leaves it unchanged. The existing attribute
		' is found by the exact name "class".
		If Not String.IsNullOrEmpty(value) And element IsNot Nothing Then
			Dim attribute As XAttribute = element.Attribute("class")
			If attribute Is Nothing Then
				element.AddAttribute("class", value)
			Else
				If Not element.IsClass(value) Then
					attribute.Value = CStr(attribute.Value) & " " & value
				End If
			End If
		End If
		Return element
	End Function

	<Extension()> _
	Public Function AddStyle(ByVal element As XElement, ByVal style As String) As XElement
		' Merges style declarations so the last one for each property wins, at the position of its
		' last occurrence. Example: "color:red;width:1px" plus "color:blue" is walked in reverse,
		' keeping color:blue and width:1px and skipping color:red, and gives
		' "width:1px;color:blue;". Property names are compared as written, without trimming.
		If element Is Nothing Or style Is Nothing Then Return element

		Dim attribute As XAttribute = element.Attribute("style")
		If attribute Is Nothing Then
			element.AddAttribute("style", style)
		Else
			Dim stylesLines = attribute.Value.Split(";").Concat(style.Split(";"))
			Dim properties As New List(Of String)
			Dim stylesClean As New List(Of String)
			For Each rule In stylesLines.Reverse
				If String.IsNullOrEmpty(rule) Then Continue For

				Dim rul = rule.Split(":").First
				If properties.Contains(rul) Then Continue For

				properties.Add(rul)
				stylesClean.Add(rule & ";")
			Next
			stylesClean.Reverse()

			attribute.Value = String.Concat(stylesClean)
		End If
		Return element
	End Function

	<Extension()> _
	Public Function ToXDocument(ByVal element As XElement) As XDocument
		' Only an html root gets a DOCTYPE, written as <!DOCTYPE html> with no public or system
		' id.
		If element.Name.LocalName.EsIgualA("html") Then
			Dim docType = New XDocumentType("html", Nothing, Nothing, Nothing)
			docType.InternalSubset = Nothing
			Return New XDocument(New Object() {docType, element})
		Else
			Return New XDocument(New Object() {element})
		End If
	End Function

	''' <summary>
	''' Pasa de XDocument a XmlDocument
	''' </summary>
	<Extension()> _
	Public Function ToXmlDocument(ByVal xdoc As XDocument) As XmlDocument
		Dim xmldoc As New XmlDocument
		' The XmlReader streams the LINQ tree into the DOM and is disposed once loading ends.
		Using reader As XmlReader = xdoc.CreateReader()
			xmldoc.Load(reader)
		End Using
		Return xmldoc
	End Function

	<Extension()> _
	Public Function XmlHeader(ByVal xdoc As XDocument) As String
		Dim res As New StringBuilder
		' Builds the declaration and DOCTYPE lines by hand, because serializing the root alone
		' leaves them out.
		If xdoc.Declaration IsNot Nothing Then
			res.AppendLine(xdoc.Declaration.ToString)
		End If
		If xdoc.DocumentType IsNot Nothing Then
			' Clears the internal subset on the caller's document as a side effect.
			RemoveEmptyDocumentTypeDeclaration(xdoc)
			Dim docTypeString = xdoc.DocumentType.ToString
			' Example: "<!DOCTYPE html >" becomes "<!DOCTYPE html>" by dropping the last two
			' characters and re-adding ">".
			If docTypeString.EndsWith(" >") Then
				docTypeString = docTypeString.Left(docTypeString.Length - 2) & ">"
			End If
			res.AppendLine(docTypeString)
		End If
		Return res.ToString
	End Function

	<Extension()> _
	Public Function ToXml(ByVal xdoc As XDocument) As String
		Dim xml As New StringBuilder
		' The header comes first, then the root through ToXml(XElement), so FixScripts and the
		' string post-processing apply to the body.
		xml.Append(xdoc.XmlHeader)
		xml.Append(xdoc.Root.ToXml)
		Return xml.ToString
	End Function

	''' <summary>
	''' Devuelve un string con el código XML del xelement
	''' </summary>
	<Extension()> _
	Public Function ToXml(ByVal element As XElement) As String
		' FixScripts changes the tree itself before serialization. The resulting string then
		' passes through DecodeJsonFunctions and FixCodeIdentation.
		element.FixScripts
		Return element.ToString.DecodeJsonFunctions.FixCodeIdentation
	End Function

	''' <summary>
	''' Devuelve un string con el código XML de los elementos
	''' </summary>
	<Extension()> _
	Public Function ToXml(ByVal elements As IEnumerable(Of XElement)) As String
		' Each element is serialized separately and the results are joined by JoinLines.
		Return elements.Select(Function(item) item.ToXml).JoinLines
	End Function

	<Extension()> _
	Public Sub Save(ByVal xdoc As XDocument, ByVal file As IO.FileInfo)
		xdoc.Save(file.FullName)
	End Sub

	<Extension()> _
	Public Function InferDataset(ByVal xml As XDocument) As DataSet
		' Round-trips the document through a string and a stream so InferDataset can infer tables
		' from it.
		Return xml.ToString.ToStream.InferDataset()
	End Function

	''' <summary>
	''' Tags that must be written with an explicit end tag. The list is shared by the whole module
	''' and read only by InitNotEmptyTag.
	''' </summary>
	Private DicNonEmptyTags As New StringList({"script", "form", "label", "span", "div", "h1", "h2", "h3", "h4", "h5", "h6", "td", "tr", "p", "i", "b"})

#Region "Get"
	''' <summary>
	''' Devuelve el nodo XElement asociado a la string path si existe o nothing
	''' </summary>
	<Extension()> _
	Public Function TryGet(ByVal xdoc As XDocument, ByVal path As PathString) As XElement
		' Delegates to Get through [Try], with Nothing as the fallback value.
		Return [Try](Function() xdoc.Get(path), Nothing)
	End Function

	''' <summary>
	''' Devuelve el nodo XElement asociado a la string path si existe o null
	''' </summary>
	<Extension()> _
	Public Function [Get](ByVal xdoc As XDocument, ByVal path As PathString) As XElement
		' The first segment must equal the root's local name, and the rest is resolved from the
		' root. Example: "config/db/host" on a root config calls root.Get("db/host"). Any other
		' first segment throws SydadexException.
		Dim firstLevel As String = path.Segments.First
		Dim branchPath As PathString = String.Join("/", path.Segments.Skip(1))

		'El primer nodo tiene que coincidir con el nombre del root del elemento
		If Not firstLevel.EsIgualA(xdoc.Root.LocalName) Then
			Throw New SydadexException(Language.Literals.ItemNotFoundColon & " " & path.ToString)
		End If

		'El resto siempre desde el root
		Return xdoc.Root.Get(branchPath)
	End Function

#Region "Get Not XDocument"
	''' <summary>
	''' Devuelve el nodo XElement asociado a la string path si existe o null
	''' </summary>
	<Extension()> _
	Public Function [Get](ByVal element As XElement, ByVal path As PathString) As XElement
		'No comprobamos el primer nodo
		Dim currentLevel As String = path.Segments.FirstOrDefault
		' Each recursive call consumes one segment. When no segment is left, currentLevel is
		' Nothing and element itself is returned. ".." climbs to the parent, "{name}" finds a
		' single descendant at any depth, and a plain name finds a direct child. Example:
		' "a/{c}/.." returns the parent of the unique c under child a.
		Dim subPath As PathString = String.Join("/", path.Segments.Skip(1))

		'Si es null no buscamos la siguiente
		Dim current As XElement = element.Get(currentLevel)
		If String.IsNullOrEmpty(currentLevel) Then
			Return element
		ElseIf current IsNot Nothing Then
			Return current.Get(subPath)
		Else
			Throw New SydadexException(Language.Literals.ItemNotFoundColon & " " & path.ToString)
		End If
	End Function

	''' <summary>
	''' Devuelve el valor del nodo XElement asociado a la string path si existe o null
	''' </summary>
	<Extension()> _
	Public Function TryGetValue(Of T)(ByVal element As XElement, ByVal path As PathString) As T
		' Reads the Value of the resolved node and converts it with CreateFrom. A missing node or
		' a failed conversion falls back through [Try].
		Return [Try](Function() CreateFrom(GetType(T), element.Get(path).Value, Nothing), Nothing)
	End Function

	<Extension()> _
	Private Function [Get](ByVal element As XElement, ByVal name As String) As XElement
		' Several matches make SingleOrDefault throw InvalidOperationException, which reaches
		' callers of the public Get instead of SydadexException.
		If element Is Nothing OrElse name Is Nothing Then
			Return Nothing
		ElseIf name = ".." Then
			Return element.Parent
		ElseIf name.StartsWith("{") And name.EndsWith("}") Then
			name = name.TrimStart("{"c).TrimEnd("}"c)
			Return element.Descendants().Where(Function(c) c.LocalName.EsIgualA(name)).SingleOrDefault
		Else
			Return element.Elements.Where(Function(c) c.LocalName.EsIgualA(name)).SingleOrDefault
		End If
	End Function
#End Region
#End Region

	<Extension()> _
	Public Sub InitNotEmptyTag(ByVal element As XElement)
		' Only tags listed in DicNonEmptyTags are forced open.
		If DicNonEmptyTags.Contains(element.LocalName) Then
			element.NotEmptyTag
		End If
	End Sub

	<Extension()> _
	Public Sub NotEmptyTag(ByVal element As XElement)
		' An element that already has nodes is left as it is. An empty one gets empty content so
		' it serializes as <tag></tag>.
		If element.Nodes.Count = 0 Then
			element.Value = String.Empty
		End If
	End Sub

	<Extension()> _
	Public Function ToXmlResponseMessage(ByVal xdoc As XDocument) As HttpResponseMessage
		' The status code is the HttpResponseMessage default, and FixScripts is not applied here,
		' unlike the HTML variant.
		Dim content As StringContent = xdoc.ToStringContent(MimeType.Xml, Encoding.UTF8)
		Return New HttpResponseMessage With {.Content = content}
	End Function

	<Extension()> _
	Public Function ToTextResponseMessage(ByVal node As XText, Optional ByVal statusCode As HttpStatusCode = System.Net.HttpStatusCode.OK) As HttpResponseMessage
		' Only the node's Value is sent, as UTF-8 plain text.
		Return ExtensionesDeString.ToHttpResponseMessage(ExtensionesDeString.ToStringContent(node.Value, MimeType.Text, Encoding.UTF8), statusCode)
	End Function

	<Extension()> _
	Public Function ToHtmlResponseMessage(ByVal xdoc As XDocument, Optional ByVal status As HttpStatusCode = System.Net.HttpStatusCode.OK) As HttpResponseMessage
		' Scripts are fixed on the root before serializing, which mutates the caller's document.
		xdoc.Root.FixScripts
		Dim content As StringContent = xdoc.ToStringContent(MimeType.Html, Encoding.UTF8)
		Return New HttpResponseMessage With {.Content = content, .StatusCode = status}
	End Function

	<Extension()> _
	Public Function ToStringContent(ByVal xdoc As XDocument, ByVal contentType As MimeType, Optional ByVal encoding As Encoding = Nothing) As StringContent
		' XDocument.ToString omits the XML declaration, so only the DOCTYPE and the tree are sent.
		Return ExtensionesDeString.ToStringContent(RemoveEmptyDocumentTypeDeclaration(xdoc).ToString, contentType, encoding)
	End Function

	<Extension()> _
	Public Function RemoveEmptyDocumentTypeDeclaration(ByVal xdoc As XDocument) As XDocument
		If xdoc.DocumentType IsNot Nothing Then
			' Clears the internal subset so the DOCTYPE is written without one. Mutates and
			' returns the same document for chaining.
			xdoc.DocumentType.InternalSubset = Nothing
		End If
		Return xdoc
	End Function

#Region "Select"
	<Extension()> _
	Public Function SelectNodes(xdoc As XDocument, name As String) As IEnumerable(Of XElement)
		' Compares with =, not the EsIgualA used by GetDescendants.
		Return xdoc.Descendants.Where(Function(i) i.LocalName = name)
	End Function

	<Extension()> _
	Public Function SelectNodes(elem As XElement, name As String) As IEnumerable(Of XElement)
		Return elem.Descendants.Where(Function(i) i.LocalName = name)
	End Function

	<Extension()> _
	Public Function SelectNode(elem As XElement, name As String) As XElement
		' Returns the first match in document order, or Nothing.
		Return elem.SelectNodes(name).FirstOrDefault
	End Function
#End Region


	''' <summary>
	''' Devuelve una colección de XElement que tienen la clase css solicitada
	''' </summary>
	<Extension()> _
	Public Function SelectWithCss(ByVal xdoc As XDocument, css As String) As IEnumerable(Of XElement)
		' Delegates to the root's SelectWithCss.
		Return xdoc.Root.SelectWithCss(css)
	End Function

	''' <summary>
	''' Resultado de comprobar si el documento es un XHTML válido
	''' </summary>
	''' <param name="xdoc">Documento XDocument</param>
	''' <returns>Si el resultado es texto es error, nada si las validaciones son ok</returns>
	<Extension()> _
	Public Function IsHtml(ByVal xdoc As XDocument)
		' Declared without a return type, so the value comes back as Object.
		Return xdoc.Root.IsHtml
	End Function


	''' <summary>
	''' Devuelve el xml en string incluyendo la cabecera, el tipo y la indentación
	''' </summary>
	<Extension()> _
	Public Function ToStringWithDeclaration(ByVal xdoc As XDocument) As String
		' Save includes the declaration. Because the target is a StringWriter, the declaration
		' reports utf-16.
		Dim builder As New Text.StringBuilder
		Using writer As New IO.StringWriter(builder)
			xdoc.Save(writer)
			Return builder.ToString
		End Using
	End Function


	<Extension()> _
	Public Function SignXML(xdoc As XDocument, clavePrivada As XElement) As Xml.XmlDocument
		' FromXmlString loads RSA parameters from the key's XML, which must include the private
		' part for signing. The document is converted to a new XmlDocument, so xdoc is left
		' unsigned.
		Dim sha1 As New System.Security.Cryptography.RSACryptoServiceProvider()
		sha1.FromXmlString(clavePrivada.ToString)
		Return SignXML(ToXmlDocument(xdoc), sha1)
	End Function

	''' <summary>
	''' Firma el documento XML con la clave privada y devuelve el documento 
	''' </summary>
	Private Function SignXML(xmldoc As Xml.XmlDocument, ClavePrivada As System.Security.Cryptography.RSACryptoServiceProvider) As Xml.XmlDocument

		' Create the object and load the XML data.
		Dim signedXml As New System.Security.Cryptography.Xml.SignedXml(xmldoc)
		' Uses inclusive canonical XML 1.0 without comments.
		signedXml.SignedInfo.CanonicalizationMethod = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315"

		' Create a reference for this signature.
		Dim reference As New System.Security.Cryptography.Xml.Reference(String.Empty)
		' An empty reference URI signs the whole document. The enveloped-signature transform
		' leaves the Signature element out of the digest, so appending it afterwards keeps the
		' signature valid.
		reference.AddTransform(New System.Security.Cryptography.Xml.XmlDsigEnvelopedSignatureTransform(False))
		signedXml.AddReference(reference)

		' Assign the key for this object 
		signedXml.SigningKey = ClavePrivada

		' Compute and get the signature.
		signedXml.ComputeSignature()
		Dim xmlDigitalSignature As Xml.XmlElement = signedXml.GetXml()
		' The Signature element becomes the last child of the document element. The same
		' XmlDocument is returned.
		xmldoc.DocumentElement.AppendChild(xmlDigitalSignature)

		Return xmldoc
	End Function

	<Extension()> _
	Public Function IsSigned(xmldoc As Xml.XmlDocument, clavePublica As XElement) As Boolean
		' Only public RSA parameters are needed for verification.
		Dim sha1 As New System.Security.Cryptography.RSACryptoServiceProvider()
		sha1.FromXmlString(clavePublica.ToString)
		Dim signedXml As New System.Security.Cryptography.Xml.SignedXml(xmldoc)

		' Find the "Signature" node and create a new XmlNodeList object.
		Dim sigElements As System.Xml.XmlNodeList = xmldoc.GetElementsByTagName("Signature", System.Security.Cryptography.Xml.SignedXml.XmlDsigNamespaceUrl)
		' Only the first Signature in the XML-DSig namespace is checked. A document without one
		' returns False.
		Dim firstSigElement = sigElements.Item(0)
		If firstSigElement IsNot Nothing Then
			' Load the Signature node.
			signedXml.LoadXml(CType(firstSigElement, XmlElement))

			' Check the signature and return the result.
			Return signedXml.CheckSignature(sha1)
		Else
			Return False
		End If
	End Function

#Region "HTML to datatable"

	''' <summary>
	''' Devuelve un datatable con los datos de la tabla (si solo hay una) que haya en el html. Devuelve null si no hay tablas en el html
	''' </summary>
	<Extension()> _
	Public Function HtmlTableToDataTable(tableHtml As XDocument) As DataTable
		' Passes table index 0 to HtmlTableSydadexView.GetDataTable.
		Return HtmlTableSydadexView.GetDataTable(tableHtml, 0)
	End Function

#End Region

End Module
