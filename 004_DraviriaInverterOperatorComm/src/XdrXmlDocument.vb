' Wraps an MSXML 3.0 DOM document that is checked against XDR schemas and read or edited by XPath.
' The constructor registers every schema row in a schema cache. A document is then either loaded
' and validated with LoadXmlDoc, or built with AppendChildElement, starting with an empty path for
' the root. The getters and SetXmlAttrValue act on whichever document is current, and load and
' validation errors are written to SharedResource.trace.
Imports System.Xml
Imports System.Xml.Schema
Imports MSXML2

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class XdrXmlDocument
  ''' <summary>
  ''' MS XML をコントロールするコンポーネントオブジェクト
  ''' </summary>
  Private xmlObj As DOMDocument30
  Public ReadOnly Property XmlObject() As DOMDocument30
    Get
      Return xmlObj
    End Get
  End Property
  Private mSchemaPath As String = String.Empty
  ''' <summary>
  ''' Each row is one schema: column 0 is the namespace prefix, empty for the default namespace, and
  ''' column 1 is the schema file name under the schema path.
  ''' </summary>
  Private mSchemas As String(,)
  Public Sub New(ByVal schemas As String(,), ByVal schemaPath As String)
    mSchemas = schemas
    mSchemaPath = schemaPath
    Dim schemaCache As New XMLSchemaCache30Class
    Dim len As Integer
    len = schemas.GetLength(0)
    For i As Integer = 0 To len - 1
      ' A row ("", "a.xml") with schema path P maps namespace x-schema:a.xml to the file P &
      ' "a.xml".
      schemaCache.add("x-schema:" & schemas(i, 1), mSchemaPath & schemas(i, 1))
    Next
    xmlObj = New DOMDocument30Class()
    xmlObj.schemas = schemaCache
    ' Synchronous loading makes loadXML return only after parsing, so LoadXmlDoc can test its
    ' result at once.
    xmlObj.async = False
  End Sub
  Private Sub CheckParseError(ByVal pError As IXMLDOMParseError)
    Dim s As String
    With pError
      s = "次の XML ドキュメントの読み込みに失敗しました :" & _
      "次のエラーが原因です :" & vbCrLf & _
      "エラー # : " & .errorCode & ": " & .reason & "行 #: " & _
      .line & vbCrLf & "行位置 : " & .linepos & vbCrLf & _
      "ファイル内の位置 : " & .filepos & vbCrLf & _
      "ソース テキスト : " & .srcText & vbCrLf & "ドキュメント URL : " & .url
    End With
    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, s)
  End Sub
  ''' <summary>
  ''' XMLの読込とスキーマ定義はあってるかの判定
  ''' </summary>
  Public Function LoadXmlDoc(ByVal xmldoc As String) As Boolean
    Try
      'XMLドキュメントのロード
      If Not xmlObj.loadXML(xmldoc) Then
        CheckParseError(xmlObj.parseError)
        Return False
      End If
      'XMLドキュメントの検証
      Dim pError As IXMLDOMParseError = xmlObj.validate()
      If pError.errorCode <> 0 Then
        CheckParseError(pError)
        Return False
      End If
      Return True
    Catch
      ' A COM exception from MSXML ends here with False, and its message is taken from the VB Err
      ' object.
      SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "   Xml document load error." & Err().Description)
      Return False
    End Try
  End Function
  ''' <summary>
  ''' 引数で指定された key の値を返却する
  ''' </summary>
  ''' <param name="xPath">
  ''' 取得するデータの key を指定する
  ''' </param>
  ''' <returns>取得した値</returns>
  Public Function GetAttributeValue(ByVal xPath As String) As String
    Dim val As String = ""
    Dim xmlElement As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
    ' A path that matches nothing gives an empty string, the same as a node whose text is empty.
    If xmlElement IsNot Nothing Then
      val = xmlElement.text
    End If
    Return val
  End Function
  Public Function GetAttributesValue(ByVal xPath As String) As String()
    Dim list As New ArrayList
    Dim xmlElements As IXMLDOMNodeList = xmlObj.selectNodes(xPath)
    For Each xmlElement As IXMLDOMNode In xmlElements
      list.Add(xmlElement.text)
    Next
    ' Texts keep document order, and no match gives a zero-length array.
    Return list.ToArray(GetType(String))
  End Function
  Public Function GetXmlAttrValueByte(ByVal xPath As String) As Byte()
    Dim Value(0) As Byte
    Dim xmlElement As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
    If xmlElement IsNot Nothing Then
      ' Text is read as hex pairs, so "0A1F" gives {&H0A, &H1F}. With no node, or text under two
      ' characters, the initial one-element array holding 0 is returned; an odd trailing character
      ' is ignored and non-hex text makes Byte.Parse throw.
      For index As Integer = 0 To xmlElement.text.Length \ 2 - 1
        ReDim Preserve Value(index)
        Value(index) = Byte.Parse(xmlElement.text.Substring(index * 2, 2), System.Globalization.NumberStyles.HexNumber)
      Next
    End If
    Return Value
  End Function
  Public Function GetXmlChildTagName(ByVal xPath As String) As String
    Dim parentNode As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
    If parentNode Is Nothing Then
      Return ""
    End If
    ' firstChild may be a text node, whose nodeName is #text rather than an element name.
    Dim xmlElement As IXMLDOMNode = parentNode.firstChild
    If xmlElement Is Nothing Then
      Return ""
    Else
      Return xmlElement.nodeName
    End If
  End Function
  ''' <summary>
  ''' 引数で指定された key の値を設定する
  ''' </summary>
  ''' <param name="xPath">設定する項目の key を指定する</param>
  ''' <param name="value">設定する値</param>
  ''' <returns>設定できた場合：true 設定できない場合：false</returns>
  Public Function SetXmlAttrValue(ByVal xPath As String, ByVal value As String) As Boolean
    Dim Result As Boolean = False
    Dim xmlElement As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
    If xmlElement IsNot Nothing Then
      ' Setting text replaces all of the node's child content with a single text node.
      xmlElement.text = value
      Result = True
    End If
    Return Result
  End Function
  Public Function AppendChildElement(ByVal xPath As String, ByVal name As String, ByVal attrList As IDictionary(Of String, String)) As Boolean
    Dim xmlElement As IXMLDOMElement = xmlObj.createElement(name)
    Dim xmlnode As IXMLDOMNode
    ' An empty path builds the root, and the xml declaration is appended first so that it precedes
    ' the root element.
    If String.IsNullOrEmpty(xPath) Then
      Dim pi As IXMLDOMProcessingInstruction = _
        xmlObj.createProcessingInstruction("xml", "version=""1.0"" encoding=""utf-16""")
      xmlObj.appendChild(pi)
      Dim len As Integer = mSchemas.GetLength(0)
      For i As Integer = 0 To len - 1
        Dim str As String = "xmlns"
        If Not String.IsNullOrEmpty(mSchemas(i, 0)) Then
          ' Prefix "a" yields xmlns:a="x-schema:file", while an empty prefix yields the default
          ' xmlns.
          str &= ":" & mSchemas(i, 0)
        End If
        xmlElement.setAttribute(str, "x-schema:" & mSchemas(i, 1))
      Next
      xmlnode = xmlObj.appendChild(xmlElement)
    Else
      Dim parent As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
      If parent Is Nothing Then
        Return False
      End If
      xmlnode = parent.appendChild(xmlElement)
    End If
    ' Attributes go on the node as inserted, whether root or child; attrList must not be Nothing.
    For Each key As String In attrList.Keys
      Dim attribute As IXMLDOMAttribute = xmlObj.createAttribute(key)
      attribute.text = attrList(key)
      xmlnode.attributes.setNamedItem(attribute)
    Next
    ' This returns False only when the parent path matches no node.
    Return True
  End Function
End Class
