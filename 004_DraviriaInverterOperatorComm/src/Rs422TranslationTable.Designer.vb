Option Strict Off
Option Explicit On

Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
Friend Class Rs422TranslationTable
    
    Private idRegistersField As Rs422TranslationTable_IdRegisters
    
    Private scanDevicesField() As Rs422TranslationTable_ScanDevice = New Rs422TranslationTable_ScanDevice(-1) {}
    
    Private schemasName(,) As String = New String(-1,-1) {}
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property IdRegisters() As Rs422TranslationTable_IdRegisters
        Get
            Return Me.idRegistersField
        End Get
        Set
            Me.idRegistersField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property ScanDevices() As Rs422TranslationTable_ScanDevice()
        Get
            Return Me.scanDevicesField
        End Get
        Set
            Me.scanDevicesField = value
        End Set
    End Property
    
    Public Sub Deserialize(ByVal infoXml As String)
        Dim doc As New System.Xml.XmlDocument()
        doc.LoadXml(infoXml)
        Dim reader As New System.Xml.XmlNodeReader(doc)
        Dim isEmptyElement As Boolean = reader.IsEmptyElement
        While ((isEmptyElement = false) _
                    AndAlso reader.Read)
            If (reader.NodeType = System.Xml.XmlNodeType.Element) Then
                Dim localName As String = reader.LocalName
                If (localName = "IdRegisters") Then
                    Dim childItem As New Rs422TranslationTable_IdRegisters
                    childItem.Deserialize(reader)
                    Me.idRegistersField = childItem
                    
                Else If (localName = "ScanDevice") Then
                    
                    Dim childItem As New Rs422TranslationTable_ScanDevice
                    childItem.Deserialize(reader)
                    
                    Array.Resize(scanDevicesField, Me.scanDevicesField.Length + 1)
                    Me.scanDevicesField(Me.scanDevicesField.Length - 1) = childItem
                    
                End If
            End If
            If (reader.LocalName = "Rs422TranslationTable" AndAlso reader.NodeType = System.Xml.XmlNodeType.EndElement) Then
                Return
            End If
        End While
    End Sub
    
End Class

'''<remarks/>
<System.Runtime.InteropServices.ComVisibleAttribute(false)>  _
Friend Class Rs422TranslationTable_IdRegisters
    
    Private itemsField() As Rs422TranslationTable_Register = New Rs422TranslationTable_Register(-1) {}
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Device")>  _
    Public Property Items() As Rs422TranslationTable_Register()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    Friend Sub Deserialize(ByRef reader As System.Xml.XmlNodeReader)
        Dim isEmptyElement As Boolean = reader.IsEmptyElement
        Dim selfDepth As Integer = reader.Depth
        
        While ((isEmptyElement = false) _
                    AndAlso reader.Read)
            If (reader.NodeType = System.Xml.XmlNodeType.Element) Then
                Dim localName As String = reader.LocalName
                If (localName = "Register") Then
                    Dim childItem As New Rs422TranslationTable_Register
                    childItem.Deserialize(reader)
                    Array.Resize(itemsField, Me.itemsField.Length + 1)
                    Me.itemsField(Me.itemsField.Length - 1) = childItem
                End If
            End If
            If (reader.LocalName = "IdRegisters" AndAlso reader.NodeType = System.Xml.XmlNodeType.EndElement AndAlso selfDepth = reader.Depth) Then
                Return
            End If
        End While
    End Sub
    
    
End Class

'''<remarks/>
Friend Class Rs422TranslationTable_Register
    
    Private nameField As String
    
    Private addressField As String
    
    Private countField As String
    
    Private addressrefField As String
    
    Private valueField As String
    
    <System.Diagnostics.DebuggerNonUserCode()>  _
    Public Sub New()
    End Sub
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Address() As String
        Get
            Return Me.addressField
        End Get
        Set
            Me.addressField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Count() As String
        Get
            Return Me.countField
        End Get
        Set
            Me.countField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Addressref() As String
        Get
            Return Me.addressrefField
        End Get
        Set
            Me.addressrefField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    Friend Sub Deserialize(ByRef reader As System.Xml.XmlNodeReader)
        Dim isEmptyElement As Boolean = reader.IsEmptyElement
        Dim selfDepth As Integer = reader.Depth
        While reader.MoveToNextAttribute
            If reader.NodeType = System.Xml.XmlNodeType.Attribute Then
                Dim localName As String = reader.LocalName
                If (localName = "name") Then
                    Me.nameField = reader.Value
                ElseIf (localName = "address") Then
                    Me.addressField = reader.Value
                ElseIf (localName = "count") Then
                    Me.countField = reader.Value
                ElseIf (localName = "addressref") Then
                    Me.addressrefField = reader.Value
                ElseIf (localName = "value") Then
                    Me.valueField = reader.Value
                End If
            End If
        End While
    End Sub
    
    Friend Function Clone() As Rs422TranslationTable_Register
        Dim cloneItem As New Rs422TranslationTable_Register()
        cloneItem.nameField = Me.nameField
        cloneItem.addressField = Me.addressField
        cloneItem.countField = Me.countField
        cloneItem.addressrefField = Me.addressrefField
        cloneItem.valueField = Me.valueField
        Return cloneItem
    End Function
    
End Class
