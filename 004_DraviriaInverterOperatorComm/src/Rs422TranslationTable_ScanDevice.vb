' Holds one ScanDevice entry of a translation table: four string attributes and an ordered array
' of Rs422TranslationTable_Register items. The entry is filled either through the
' XML-serializer-attributed properties or by Deserialize walking an XmlNodeReader, which reads the
' element's attributes and then hands each Register child to that item's own Deserialize. Clone
' builds a new instance whose array holds each item's Clone result.
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Draviria Standard DeviceSchema Version 1.210 ScanDevice クラス
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class Rs422TranslationTable_ScanDevice
  Private nameField As String

  Private manufactureIdField As String

  Private deviceTypeIdField As String

  Private subDeviceTypeField As String

  Private itemsField() As Rs422TranslationTable_Register

  Public Sub New()
    ' Starts as a zero-length array rather than Nothing, so Deserialize and Clone can read Length
    ' and grow it without a null check.
    ReDim itemsField(-1)
  End Sub

  <XmlAttributeAttribute()> _
  Public Property Name() As String
    Get
      Return Me.nameField
    End Get
    Set(ByVal value As String)
      Me.nameField = value
    End Set
  End Property

  <XmlAttributeAttribute()> _
  Public Property ManufactureId() As String
    Get
      Return Me.manufactureIdField
    End Get
    Set(ByVal value As String)
      Me.manufactureIdField = value
    End Set
  End Property

  <XmlAttributeAttribute()> _
  Public Property DeviceTypeId() As String
    Get
      Return Me.deviceTypeIdField
    End Get
    Set(ByVal value As String)
      Me.deviceTypeIdField = value
    End Set
  End Property

  <XmlAttributeAttribute()> _
  Public Property SubDeviceType() As String
    Get
      Return Me.subDeviceTypeField
    End Get
    Set(ByVal value As String)
      Me.subDeviceTypeField = value
    End Set
  End Property

  <XmlElementAttribute("Device")> _
  Public Property Items() As Rs422TranslationTable_Register()
    Get
      Return Me.itemsField
    End Get
    Set(ByVal value As Rs422TranslationTable_Register())
      Me.itemsField = value
    End Set
  End Property

  Friend Sub Deserialize(ByRef reader As XmlNodeReader)
    Dim attrName As String
    Dim depth As Integer
    Dim isEmptyElement As Boolean
    Dim obj As Rs422TranslationTable_Register

    isEmptyElement = reader.IsEmptyElement
    ' Depth is taken before moving onto the attributes, so it is the ScanDevice element's own
    ' depth and later identifies its matching end tag.
    depth = reader.Depth

    ' Attributes not named below are skipped, and a missing one leaves its field at Nothing.
    While reader.MoveToNextAttribute
      If reader.NodeType = XmlNodeType.Attribute Then
        attrName = reader.LocalName
        If attrName = "name" Then
          Me.nameField = reader.Value
        ElseIf attrName = "manufactureId" Then
          Me.manufactureIdField = reader.Value
        ElseIf attrName = "deviceTypeId" Then
          Me.deviceTypeIdField = reader.Value
        ElseIf attrName = "subDeviceType" Then
          Me.subDeviceTypeField = reader.Value
        End If
      End If
    End While

    ' An empty element such as <ScanDevice/> has no end tag, so the loop is skipped and Items
    ' stays empty.
    Do While isEmptyElement = False AndAlso reader.Read
      If reader.NodeType = XmlNodeType.Element Then
        If (reader.LocalName = "Register") Then
          obj = New Rs422TranslationTable_Register
          ' The Register's Deserialize advances this same reader, so the loop carries on from
          ' wherever that call stops.
          obj.Deserialize(reader)
          ' The array grows by one per Register, keeping document order; three Register children
          ' give Length 3.
          Array.Resize(Me.itemsField, Me.itemsField.Length + 1)
          Me.itemsField(Me.itemsField.Length - 1) = obj
        End If
      End If
      ' Requiring the start depth keeps an end tag of the same name at another depth from ending
      ' the read.
      If (reader.LocalName = "ScanDevice") AndAlso (reader.NodeType = XmlNodeType.EndElement) AndAlso (depth = reader.Depth) Then
        Exit Do
      End If
    Loop
  End Sub

  Friend Function Clone() As Rs422TranslationTable_ScanDevice
    Dim scandevice As New Rs422TranslationTable_ScanDevice

    scandevice.deviceTypeIdField = Me.deviceTypeIdField

    Array.Resize(scandevice.itemsField, Me.itemsField.Length)
    For i As Integer = 0 To Me.itemsField.Length - 1
      scandevice.itemsField(i) = Me.itemsField(i).Clone
    Next

    scandevice.manufactureIdField = Me.manufactureIdField
    scandevice.nameField = Me.nameField
    scandevice.subDeviceTypeField = Me.subDeviceTypeField

    Return scandevice
  End Function
End Class
