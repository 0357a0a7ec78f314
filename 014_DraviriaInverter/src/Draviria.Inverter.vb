' Wraps an MSXML DOMDocument30 so callers can load, validate, read and build XML through XPath.
' The constructor takes a two-column schema table and registers each schema file in a cache under
' "x-schema:" plus its name. AppendChildElement writes those same names into xmlns attributes, so
' documents it builds can be checked by LoadXmlDoc against that cache. All helpers work on the
' single document held in xmlObj. Failures mostly come back as False or empty values and trace
' output, but helpers that need a selected node throw when it is missing.
Imports System
Imports System.Collections
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Xml
Imports MSXML2

<ComVisible(False)> _
Public Class XdrXmlDocument

    Private xmlObj As DOMDocument30

    Private mSchemaPath As String = String.Empty
    ''' <summary>
    ''' One row per schema: (i, 0) is a namespace prefix, empty for the default namespace, and (i,
    ''' 1) is a file name that is joined to mSchemaPath to load it.
    ''' </summary>
    Private mSchemas(,) As String

    Public ReadOnly Property XmlObject() As DOMDocument30
        Get
            Return xmlObj
        End Get
    End Property

    Public Sub New(ByVal schemas(,) As String, ByVal schemaPath As String)

        mSchemas = schemas
        mSchemaPath = schemaPath

        Dim cache As XMLSchemaCache30 = New XMLSchemaCache30
        Dim schemaCnt As Integer
        schemaCnt = schemas.GetLength(0)

        ' Each row adds one cache entry, and its key must match the x-schema name that
        ' AppendChildElement writes for the same row.
        For i As Integer = 0 To schemaCnt - 1
            ' add shcema to cache
            cache.add("x-schema:" & schemas(i, 1), mSchemaPath & schemas(i, 1))

        Next i

        xmlObj = New DOMDocument30
        xmlObj.schemas = cache
        ' With synchronous loading, loadXML finishes parsing before it returns, so LoadXmlDoc can
        ' check the result straight away.
        xmlObj.async = False
    End Sub

    Private Sub CheckParseError(ByVal pError As IXMLDOMParseError)
        With pError
            Dim sMessage As String = _
                "次の XML ドキュメントの読み込みに失敗しました :" & _
                "次のエラーが原因です :" & vbCrLf & _
                "エラー # : " & .errorCode & ": " & pError.reason & _
                "行 #: " & .line & vbCrLf & _
                "行位置 : " & .linepos & vbCrLf & _
                "ファイル内の位置 : " & .filepos & vbCrLf & _
                "ソース テキスト : " & .srcText & vbCrLf & _
                "ドキュメント URL : " & .url
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, sMessage)
        End With
    End Sub

    ''' <summary>
    ''' Parses the string, then validates the whole document against the cached schemas, and returns
    ''' True only when both steps succeed. Parse and validation errors are traced through
    ''' CheckParseError, and any exception is traced and returned as False.
    ''' </summary>
    Public Function LoadXmlDoc(ByVal xmldoc As String) As Boolean
        Try
            If Not xmlObj.loadXML(xmldoc) Then
                SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "document > " & xmldoc)
                Dim xmlErrObj As IXMLDOMParseError = xmlObj.parseError
                CheckParseError(xmlErrObj)
                xmlErrObj = Nothing
                Return False
            Else
                Dim xmlErrObj As IXMLDOMParseError = xmlObj.validate()
                If xmlErrObj.errorCode <> 0 Then
                    CheckParseError(xmlErrObj)
                    Return False
                End If

                Return True
            End If

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of the first node that matches xPath, or an empty string when nothing
    ''' matches.
    ''' </summary>
    Public Function GetAttributeValue(ByVal xPath As String) As String
        Dim retVal As String = ""

        Dim ele As IXMLDOMNode = xmlObj.selectSingleNode(xPath)

        If Not (ele Is Nothing) Then
            retVal = ele.text
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Collects the text of every matching node in document order; no match gives an empty array.
    ''' </summary>
    Public Function GetAttributesValue(ByVal xPath As String) _
        As String()
        Dim retVal As New System.Collections.ArrayList
        Dim eleList As IXMLDOMNodeList = xmlObj.selectNodes(xPath)

        For Each ele As IXMLDOMNode In eleList
            retVal.Add(ele.text)
        Next

        Return DirectCast(retVal.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' Reads the node text as pairs of decimal digits, one byte per pair, so "0512" gives {5, 12}
    ''' and an odd last character is ignored. With no node, or text shorter than two characters, the
    ''' result is the one-element array {0}.
    ''' </summary>
    Public Function GetXmlAttrValueByte(ByVal xPath As String) As Byte()
        Dim retVal(0) As Byte

        Dim ele As IXMLDOMNode = xmlObj.selectSingleNode(xPath)

        If Not (ele Is Nothing) Then
            For i As Integer = 0 To ele.text.Length \ 2 - 1
                Array.Resize(Of Byte)(retVal, i + 1)
                retVal(i) = Byte.Parse(ele.text.Substring(i * 2, 2))
            Next i
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' xPath must match a node, because its firstChild is read without a check. Returns that
    ''' child's name, or an empty string when the node has no children.
    ''' </summary>
    Public Function GetXmlChildTagName(ByVal xPath As String) As String
        Dim sTagName As String

        Dim ele As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
        Dim node As IXMLDOMNode = ele.firstChild

        If node Is Nothing Then
            sTagName = ""
        Else
            sTagName = node.nodeName
        End If

        Return sTagName
    End Function

    ''' <summary>
    ''' Replaces the text of the first matching node; returns False and changes nothing when xPath
    ''' matches no node.
    ''' </summary>
    Public Function SetXmlAttrValue(ByVal xPath As String, _
                                        ByVal value As String) As Boolean
        Dim retVal As Boolean = False

        Dim ele As IXMLDOMNode = xmlObj.selectSingleNode(xPath)

        If Not (ele Is Nothing) Then
            ele.text = value
            retVal = True
        End If

        Return retVal
    End Function

    Public Function AppendChildElement( _
                ByVal xPath As String, _
                ByVal name As String, _
                ByVal attrList As IDictionary(Of String, String)) As Boolean

        Dim newEle As IXMLDOMElement = xmlObj.createElement(name)
        Dim refChildNode As IXMLDOMNode

        ' An empty xPath builds the document root: the XML declaration first, then the new element
        ' with one xmlns attribute per schema row. For example, prefix "dt" and file "a.xml" give
        ' xmlns:dt="x-schema:a.xml". Later calls with an xPath need this root to select from.
        If (String.IsNullOrEmpty(xPath)) Then
            ' create Processing Instruction
            Dim pi As IXMLDOMProcessingInstruction = _
                xmlObj.createProcessingInstruction("xml", _
                "version=""1.0"" encoding=""utf-16""")

            xmlObj.appendChild(pi)

            Dim cnt As Integer = mSchemas.GetLength(0)

            ' append schema ( set xml namespace attribute )
            For i As Integer = 0 To cnt - 1
                Dim sName As String = "xmlns"

                If Not String.IsNullOrEmpty(mSchemas(i, 0)) Then
                    sName = sName & ":" & mSchemas(i, 0)
                End If
                newEle.setAttribute(sName, "x-schema:" & mSchemas(i, 1))
            Next i

            refChildNode = xmlObj.appendChild(newEle) ' append element
        Else
            ' A non-empty xPath must match a node, which receives the new element as its last
            ' child.
            Dim ele As IXMLDOMNode = xmlObj.selectSingleNode(xPath)
            refChildNode = ele.appendChild(newEle) ' append element
        End If

        ' add element attribute
        For Each key As String In attrList.Keys
            Dim newAttr As IXMLDOMAttribute = xmlObj.createAttribute(key)
            newAttr.text = attrList(key)
            refChildNode.attributes.setNamedItem(newAttr)
        Next

        ' The result is always True; a missing node ends in an exception instead.
        Return True
    End Function

End Class
