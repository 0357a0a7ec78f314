Imports System.Collections.Specialized
Imports System.Reflection
Imports Draviria.DeviceSchema
Imports Jigfdt.Fdt100

''' <summary>
''' The parameter set of the Modbus DTM (channel settings per protocol group) or, through Init(xml),
''' of a child device's bus information. Written after the parameter classes of parts 004 and 014.
''' </summary>
<Serializable(), Runtime.InteropServices.ComVisible(False)> _
Friend Class DtmParameter
    Private mParameter As DTMParameterSchema

    <NonSerialized()> _
    Private mCommMainImpl As CommMainImpl

    Private mVariableList As IDictionary(Of String, Fdt_DtmVariable)
    Private mVariantList As IDictionary(Of String, Fdt_Variant)
    ''' <summary>Variable names per group (DtmVariables) name.</summary>
    Private mVariablesList As NameValueCollection

    Friend WriteOnly Property CommMain() As CommMainImpl
        Set(ByVal value As CommMainImpl)
            mCommMainImpl = value
        End Set
    End Property

    Friend ReadOnly Property VariantList() As IDictionary(Of String, Fdt_Variant)
        Get
            Return mVariantList
        End Get
    End Property

    Friend ReadOnly Property VariablesList() As NameValueCollection
        Get
            Return mVariablesList
        End Get
    End Property

    Friend ReadOnly Property DeviceTypeInfo() As Fdt_DtmDeviceType
        Get
            Return mParameter.CurrentDeviceType
        End Get
    End Property

    Friend Property DeviceTypeInformation() As String
        Get
            Return mParameter.CurrentDeviceType.deviceTypeInformation
        End Get
        Set(ByVal value As String)
            mParameter.CurrentDeviceType.deviceTypeInformation = value
        End Set
    End Property

    ''' <summary>The slave address of the bus information; 0 when none is given.</summary>
    Friend ReadOnly Property SlaveAddress() As UInteger
        Get
            Dim address As UInteger = 0
            For Each a As Object In BusItems()
                If TypeOf a Is DTMParameterSchemaSlaveAddress Then
                    With DirectCast(a, DTMParameterSchemaSlaveAddress)
                        If .slaveAddressSpecified Then address = .slaveAddress
                    End With
                End If
            Next
            Return address
        End Get
    End Property

    Friend ReadOnly Property UserDefinedBus() As Object
        Get
            For Each a As Object In BusItems()
                If TypeOf a Is DTMParameterSchemaUserDefinedBus Then
                    Return DirectCast(a, DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus
                End If
            Next
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property UserDefinedBusTCP() As HITModbusAddressSchemaModbusTCP
        Get
            Return TryCast(UserDefinedBus, HITModbusAddressSchemaModbusTCP)
        End Get
    End Property

    Private Function BusItems() As IList(Of Object)
        Dim items As New List(Of Object)
        For Each o As Object In mParameter.Items
            Dim fdt As DTMParameterSchemaFDT = TryCast(o, DTMParameterSchemaFDT)
            If fdt IsNot Nothing AndAlso fdt.DtmDevice IsNot Nothing AndAlso fdt.DtmDevice.BusInformation IsNot Nothing Then
                For Each b As DTMParameterSchemaBusInformation In fdt.DtmDevice.BusInformation
                    items.AddRange(b.GroupInBusInformation)
                Next
            End If
        Next
        Return items
    End Function

    ''' <summary>Builds the parameters from the DTM's template.</summary>
    Friend Sub Init()
        Dim parameterText As String = DocTemplate.ReadXmlTextFile("ModbusParameters.xml")
        parameterText = parameterText.Replace("@version@", Assembly.GetExecutingAssembly().GetName().Version.ToString)
        Init(parameterText)
    End Sub

    ''' <summary>Builds the parameters from a parameter document.</summary>
    Friend Sub Init(ByVal xmlText As String)
        mParameter = New DTMParameterSchema()
        mParameter.Deserialize(xmlText)
        mVariableList = New Dictionary(Of String, Fdt_DtmVariable)
        mVariantList = New Dictionary(Of String, Fdt_Variant)
        mVariablesList = New NameValueCollection
        If mParameter.Variables IsNot Nothing Then
            MakeList(mParameter.Variables)
        End If
    End Sub

    Private Sub MakeList(ByVal group As Fdt_DtmVariables)
        For Each obj As Object In group.GroupInDtmVariables
            If TypeOf obj Is Fdt_DtmVariable Then
                Dim vab As Fdt_DtmVariable = DirectCast(obj, Fdt_DtmVariable)
                mVariableList.Add(vab.name, vab)
                mVariablesList.Add(group.name, vab.name)
                If vab.Value IsNot Nothing AndAlso TypeOf vab.Value.GroupInValue Is Fdt_Variant Then
                    mVariantList.Add(vab.name, DirectCast(vab.Value.GroupInValue, Fdt_Variant))
                End If
            ElseIf TypeOf obj Is Fdt_DtmVariables Then
                MakeList(DirectCast(obj, Fdt_DtmVariables))
            End If
        Next
    End Sub

    Friend Sub SetDeviceType(ByVal devType As Fdt_DtmDeviceType)
        If mParameter.Items.Length >= 1 AndAlso TypeOf mParameter.Items(0) Is DTMParameterSchemaFDT Then
            DirectCast(mParameter.Items(0), DTMParameterSchemaFDT).DtmDeviceType = devType
            mParameter.CurrentDeviceType = devType
        End If
    End Sub

    Friend Function GetXmlDocument() As String
        Return mParameter.SerializeXdr()
    End Function

    ''' <summary>Range, unit, access and value list of one variable.</summary>
    Friend Function GetParameterAttribute(ByVal name As String) As ParameterAttribute
        Dim variable As Fdt_DtmVariable = mVariableList(name)
        Dim ret As New ParameterAttribute()
        ret.Name = variable.name
        ret.Descriptor = variable.descriptor
        ret.Status = variable.statusFlag
        For Each rangesItem As Fdt_Ranges In variable.Ranges
            For Each rangeItem As Fdt_Range In rangesItem.Range
                For Each obj As Object In rangeItem.LowerRange.GroupInLowerRange
                    If TypeOf obj Is Fdt_NumberData Then ret.LowerRange = DirectCast(obj, Fdt_NumberData).number
                Next
                For Each obj As Object In rangeItem.UpperRange.GroupInUpperRange
                    If TypeOf obj Is Fdt_NumberData Then ret.UpperRange = DirectCast(obj, Fdt_NumberData).number
                Next
            Next
        Next
        If variable.Value IsNot Nothing Then
            ret.Read = variable.Value.readAccess
            ret.Write = variable.Value.writeAccess
            If mVariantList.ContainsKey(name) Then
                Dim [variant] As Fdt_Variant = mVariantList(name)
                ret.IsVariant = True
                ret.ValueType = [variant].dataType
                ret.DisplayFormat = [variant].displayFormat
                If TypeOf [variant].GroupInVariant Is Fdt_EnumeratorVariable Then
                    For Each entries As Fdt_EnumeratorEntries In DirectCast([variant].GroupInVariant, Fdt_EnumeratorVariable).EnumeratorEntries
                        For Each entry As Fdt_EnumeratorEntry In entries.EnumeratorEntry
                            ret.ValueList.Add(entry.name, entry.index)
                        Next
                    Next
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Takes the values of the given document that this set holds; a value of another type is
    ''' refused and reported to the frame.
    ''' </summary>
    Friend Function SetParameter(ByVal xpath As String, ByVal xmlText As String) As Boolean
        Dim newParameters As New DtmParameter
        newParameters.Init(xmlText)
        Dim errors As New List(Of String)
        For Each key As String In newParameters.mVariantList.Keys
            If Not mVariantList.ContainsKey(key) Then
                errors.Add(key & " : Incorrect name")
                Continue For
            End If
            Dim temp As Object = newParameters.mVariantList(key).ToValue
            If mVariantList(key).ValueEquals(temp) Then
                Continue For
            End If
            If temp Is Nothing OrElse Not temp.GetType().Equals(mVariantList(key).ToValue().GetType) Then
                errors.Add(key & " : Value type miss match")
                Continue For
            End If
            If Not mVariantList(key).SetValue(temp) Then
                errors.Add(key & " : Failed when value is written.")
            End If
        Next
        If newParameters.DeviceTypeInfo IsNot Nothing AndAlso DeviceTypeInfo IsNot Nothing Then
            DeviceTypeInformation = newParameters.DeviceTypeInformation
        End If
        If errors.Count > 0 Then
            Dim errMessage As String = "Parameter setting is failed." & vbCr & vbCr & String.Join(vbCr, errors.ToArray())
            SharedResource.TraceEvent(TraceEventType.Warning, 0, errMessage)
            If mCommMainImpl IsNot Nothing AndAlso TypeOf mCommMainImpl.FdtContainer Is IDtmEvents Then
                DirectCast(mCommMainImpl.FdtContainer, IDtmEvents).OnErrorMessage(mCommMainImpl.SystemTag, errMessage)
            End If
            Return False
        End If
        Return True
    End Function
End Class
