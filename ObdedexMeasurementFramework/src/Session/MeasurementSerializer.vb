Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml
Imports Obdedex.BuildingBlocks.Serializator
Imports Obdedex.BuildingBlocks.Serializator.Serializator
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Session

    ''' <summary>
    ''' Writes measurements as XML: per measurement its state and health, per item the ids of its
    ''' item, sensor and device type, its health and its value. A value is written by the
    ''' Serializator's TypeSerializer, which names the value's class on the element, so renamed
    ''' classes are found through the ContractResolver. A value holding an item, sensor or device
    ''' type keeps only that type's id.
    ''' </summary>
    Friend NotInheritable Class MeasurementSerializer

        ''' <summary>
        ''' Every element is written in this namespace, and Deserialize looks for the same names in
        ''' it.
        ''' </summary>
        Private Const SessionNamespace As String = "http://ns.obdedex.de/MMF/Session/"
        Private Const ValueElement As String = "Value"
        ''' <summary>
        ''' An item's child of this name marks a value that keeps only a type id; ReadItem checks
        ''' for it before handing the element to TypeSerializer.
        ''' </summary>
        Private Const TypeValueElement As String = "TypeValue"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The result is a Measurements root with one Measurement element per measurement and one
        ''' Item element per item; no measurements give an empty root. Enums are written as numbers,
        ''' so files read back only while those numbers keep their meaning.
        ''' </summary>
        Friend Shared Function Serialize(measurements As IEnumerable(Of SingleMeasurement)) As String
            Dim knownTypes = KnownValueTypes.Get()
            ' One serializer per call, with the known types gathered now, so assemblies loaded
            ' since the last call are taken in.
            Dim valueSerializer As New TypeSerializer(ValueElement, SessionNamespace, knownTypes)
            Using text As New StringWriter(Globalization.CultureInfo.InvariantCulture)
                Using writer = XmlWriter.Create(text, New XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
                    writer.WriteStartElement("Measurements", SessionNamespace)
                    For Each m In measurements
                        writer.WriteStartElement("Measurement", SessionNamespace)
                        ' State and health are plain integers that ReadMeasurement parses back
                        ' with Integer.Parse.
                        writer.WriteAttributeString("State", CInt(m.MeasurementState).ToString())
                        writer.WriteAttributeString("Health", CInt(m.MeasurementHealth).ToString())
                        For Each item In m.MeasurementItemCollection
                            WriteItem(writer, valueSerializer, item)
                        Next
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()
                End Using
                ' The text is read only after the XmlWriter's Using block has ended, so everything
                ' it buffered is in the StringWriter.
                Return text.ToString()
            End Using
        End Function

        Private Shared Sub WriteItem(writer As XmlWriter, valueSerializer As TypeSerializer, item As MeasurementItem)
            writer.WriteStartElement("Item", SessionNamespace)
            writer.WriteAttributeString("ItemType", item.IdentifierTriple.ItemType.Id.ToString())
            writer.WriteAttributeString("SensorType", item.IdentifierTriple.SensorType.Id.ToString())
            writer.WriteAttributeString("DeviceType", item.IdentifierTriple.DeviceType.Id.ToString())
            writer.WriteAttributeString("Health", CInt(item.MeasurementItemHealth).ToString())
            Dim typeData = TryCast(item.Result.Data, AbstractType)
            ' For a value whose data is an item, sensor or device type, only the value's class
            ' attributes and the type's id are written; ReadTypeValue makes the class again and
            ' finds the type by that id.
            If typeData IsNot Nothing Then
                writer.WriteStartElement(TypeValueElement, SessionNamespace)
                ContractResolver.AddLiberalTypeAttributes(item.Result.GetType(), writer)
                writer.WriteAttributeString("Id", typeData.Id.ToString())
                writer.WriteEndElement()
            Else
                ' The value class's assembly is handed to ContractResolver before TypeSerializer
                ' writes the value.
                ContractResolver.AddAssembly(item.Result.GetType().Assembly)
                valueSerializer.WriteObject(writer, item.Result)
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads the layout Serialize writes. The loop stops at the first element that is not a
        ''' Measurement, and anything after it is not read.
        ''' </summary>
        Friend Shared Function Deserialize(xml As String) As List(Of SingleMeasurement)
            ContractResolver.AddAssembly(GetType(ValueBase).Assembly)
            Dim valueSerializer As New TypeSerializer(ValueElement, SessionNamespace, KnownValueTypes.Get())
            Dim result As New List(Of SingleMeasurement)
            Using reader = XmlReader.Create(New StringReader(xml), New XmlReaderSettings With {.IgnoreWhitespace = True, .IgnoreComments = True})
                ' MoveToContent skips to the root; ReadStartElement throws an XmlException when
                ' the root is not Measurements in the session namespace.
                reader.MoveToContent()
                reader.ReadStartElement("Measurements", SessionNamespace)
                While reader.IsStartElement("Measurement", SessionNamespace)
                    result.Add(ReadMeasurement(reader, valueSerializer))
                End While
            End Using
            Return result
        End Function

        Private Shared Function ReadMeasurement(reader As XmlReader, valueSerializer As TypeSerializer) As SingleMeasurement
            Dim measurement = SingleMeasurement.GetCompletelyEmpty()
            Dim manipulator As New MeasurementManipulator(measurement)
            ' The attributes are taken while the reader is still on the Measurement element,
            ' before it moves to the children.
            Dim state = CType(Integer.Parse(reader.GetAttribute("State")), MeasurementState)
            Dim health = CType(Integer.Parse(reader.GetAttribute("Health")), MeasurementHealth)
            ' A measurement without items is written as a self-closing element, which has no end
            ' tag for ReadEndElement, so the reader just moves past it.
            If reader.IsEmptyElement Then
                reader.Read()
            Else
                reader.ReadStartElement()
                While reader.IsStartElement("Item", SessionNamespace)
                    measurement.MeasurementItemCollection.Add(ReadItem(reader, valueSerializer))
                End While
                reader.ReadEndElement()
            End If
            ' State and health are applied only after every item is in the measurement.
            manipulator.SetState(state)
            manipulator.SetHealth(health)
            Return measurement
        End Function

        Private Shared Function ReadItem(reader As XmlReader, valueSerializer As TypeSerializer) As MeasurementItem
            ' Unknown ids do not fail here: KnownAbstractTypes.Find gives a new labelled type for
            ' them. A missing attribute makes Guid.Parse throw.
            Dim triple As New MeasurementItemIdentifierTriple(
                KnownAbstractTypes.Find(Of ItemType)(Guid.Parse(reader.GetAttribute("ItemType"))),
                KnownAbstractTypes.Find(Of SensorType)(Guid.Parse(reader.GetAttribute("SensorType"))),
                KnownAbstractTypes.Find(Of DeviceType)(Guid.Parse(reader.GetAttribute("DeviceType"))))
            Dim health = CType(Integer.Parse(reader.GetAttribute("Health")), MeasurementHealth)
            ' After this the reader stands on the item's one child: the value element.
            reader.ReadStartElement()
            Dim value As ValueBase
            If reader.IsStartElement(TypeValueElement, SessionNamespace) Then
                value = ReadTypeValue(reader)
            Else
                value = CType(valueSerializer.ReadObject(reader, Nothing), ValueBase)
            End If
            ' Closes the Item element; this relies on the value reader having moved fully past the
            ' value element.
            reader.ReadEndElement()
            Return New MeasurementItem(value, triple) With {.MeasurementItemHealth = health}
        End Function

        Private Shared Function ReadTypeValue(reader As XmlReader) As ValueBase
            Dim valueType = ContractResolver.ResolveCurrentNode(reader)
            Dim id = Guid.Parse(reader.GetAttribute("Id"))
            ' The class is created by its parameterless constructor, non-public ones included, and
            ' then given the type found by id in the family of its data type.
            Dim value = CType(Activator.CreateInstance(valueType, True), ValueBase)
            value.SetData(KnownAbstractTypes.Find(DataTypeOf(valueType), id))
            ' Skip moves past the TypeValue element so ReadItem's ReadEndElement meets the end of
            ' Item.
            reader.Skip()
            Return value
        End Function

        ''' <summary>
        ''' T of the ValueBase(Of T) the value class derives from.
        ''' </summary>
        Private Shared Function DataTypeOf(valueType As Type) As Type
            ' Walks up the base classes. Example: a class deriving from ValueBase(Of SensorType)
            ' gives SensorType. Without a ValueBase(Of T) base, AbstractType is returned.
            Dim t = valueType
            While t IsNot Nothing
                If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(ValueBase(Of )) Then Return t.GetGenericArguments()(0)
                t = t.BaseType
            End While
            Return GetType(AbstractType)
        End Function

    End Class

    ''' <summary>
    ''' The assemblies that may hold measurement types: this framework and those that use it.
    ''' </summary>
    Friend NotInheritable Class FrameworkAssemblies

        Private Sub New()
        End Sub

        Friend Shared Function [Get]() As List(Of Assembly)
            ' Taken are the framework's own assembly, those whose name starts with its name and a
            ' dot, and those that reference it; dynamic assemblies are left out. Only assemblies
            ' already loaded are seen.
            Dim frameworkName = GetType(ValueBase).Assembly.GetName().Name
            Return AppDomain.CurrentDomain.GetAssemblies().Where(
                Function(a) Not a.IsDynamic AndAlso (a.GetName().Name = frameworkName OrElse a.GetName().Name.StartsWith(frameworkName & ".", StringComparison.Ordinal) OrElse
                                                     a.GetReferencedAssemblies().Any(Function(r) r.Name = frameworkName))).ToList()
        End Function

        Friend Shared Function TypesOf(assembly As Assembly) As IEnumerable(Of Type)
            Try
                Return assembly.GetTypes()
            Catch ex As ReflectionTypeLoadException
                ' Of an assembly whose types partly fail to load, the types that did load are
                ' still used.
                Return ex.Types.Where(Function(t) t IsNot Nothing)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' The concrete data contract classes of the framework assemblies, given to the serializer as
    ''' known types so values may hold derived waves and units. Of classes with the same contract
    ''' name the first is taken.
    ''' </summary>
    Friend NotInheritable Class KnownValueTypes

        ''' <summary>
        ''' Starting at -1 makes the first call collect. The list is collected again whenever the
        ''' number of framework assemblies differs from the number at the last collection.
        ''' </summary>
        Private Shared _assemblyCount As Integer = -1
        Private Shared _types As List(Of Type)
        Private Shared ReadOnly _lock As New Object()

        Private Sub New()
        End Sub

        Friend Shared Function [Get]() As List(Of Type)
            SyncLock _lock
                ' The assemblies are scanned on every call, even when the cached list is returned.
                Dim assemblies = FrameworkAssemblies.Get()
                If _types Is Nothing OrElse assemblies.Count <> _assemblyCount Then
                    _assemblyCount = assemblies.Count
                    _types = Collect(assemblies)
                End If
                Return _types
            End SyncLock
        End Function

        Private Shared Function Collect(assemblies As IEnumerable(Of Assembly)) As List(Of Type)
            Dim result As New List(Of Type)
            Dim names As New HashSet(Of String)
            For Each assembly In assemblies
                For Each t In FrameworkAssemblies.TypesOf(assembly)
                    ' Only closed, concrete classes are kept, since only those can be created when
                    ' read.
                    If Not t.IsClass OrElse t.IsAbstract OrElse t.ContainsGenericParameters Then Continue For
                    Dim contract = t.GetCustomAttributes(GetType(DataContractAttribute), False).OfType(Of DataContractAttribute)().FirstOrDefault()
                    If contract Is Nothing Then Continue For
                    ' Values whose data is an item, sensor or device type are left out: they are
                    ' written as TypeValue, not through TypeSerializer.
                    If GetType(ValueBase).IsAssignableFrom(t) AndAlso GetType(AbstractType).IsAssignableFrom(DataTypeOf(t)) Then Continue For
                    Dim name = If(contract.Namespace, "http://schemas.datacontract.org/2004/07/" & t.Namespace) & "#" & If(contract.Name, t.Name)
                    If names.Add(name) Then result.Add(t)
                Next
            Next
            Return result
        End Function

        Private Shared Function DataTypeOf(valueType As Type) As Type
            Dim t = valueType
            While t IsNot Nothing
                If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(ValueBase(Of )) Then Return t.GetGenericArguments()(0)
                t = t.BaseType
            End While
            ' Object, not AbstractType, so that classes without a ValueBase(Of T) base never meet
            ' the test at 969.
            Return GetType(Object)
        End Function

    End Class

    ''' <summary>
    ''' Item, sensor and device types by id, taken from the shared fields and properties that define
    ''' them in the framework assemblies. An id defined nowhere gets a new type labelled with the id.
    ''' </summary>
    Friend NotInheritable Class KnownAbstractTypes

        Private Shared _assemblyCount As Integer = -1
        ''' <summary>
        ''' Keyed by family and id, so the same Guid in a sensor type and a device type never
        ''' collide.
        ''' </summary>
        Private Shared ReadOnly _types As New Dictionary(Of Tuple(Of Type, Guid), AbstractType)
        Private Shared ReadOnly _lock As New Object()
        Private Shared ReadOnly _unknownLabels As New FixedLabelResourceManager()

        Private Sub New()
        End Sub

        Friend Shared Function Find(Of T As AbstractType)(id As Guid) As T
            Return CType(Find(GetType(T), id), T)
        End Function

        Friend Shared Function Find(kind As Type, id As Guid) As AbstractType
            SyncLock _lock
                Dim key = Tuple.Create(FamilyOf(kind), id)
                Dim found As AbstractType = Nothing
                ' A cached type, placeholders included, is returned at once; the assemblies are
                ' scanned only on a miss, and then only when their number has changed since the
                ' last scan.
                If _types.TryGetValue(key, found) Then Return found
                Dim assemblies = FrameworkAssemblies.Get()
                If assemblies.Count <> _assemblyCount Then
                    _assemblyCount = assemblies.Count
                    Collect(assemblies)
                    If _types.TryGetValue(key, found) Then Return found
                End If
                ' The placeholder is cached, so later calls with this id get the same object.
                found = CreateUnknown(key.Item1, id)
                _types(key) = found
                Return found
            End SyncLock
        End Function

        Private Shared Function CreateUnknown(family As Type, id As Guid) As AbstractType
            Dim label = _unknownLabels.LabelResource(id.ToString())
            ' The empty Guid maps to each family's Empty(); any other unknown id gets a new type
            ' of the family, and families other than sensor and device type get an ItemType.
            If id = Guid.Empty Then
                If family Is GetType(ItemType) Then Return ItemType.Empty()
                If family Is GetType(SensorType) Then Return SensorType.Empty()
                If family Is GetType(DeviceType) Then Return DeviceType.Empty()
            End If
            If family Is GetType(SensorType) Then Return New SensorType(id, label)
            If family Is GetType(DeviceType) Then Return New DeviceType(id, label)
            Return New ItemType(id, label)
        End Function

        ''' <summary>
        ''' The class right below AbstractType that the type derives from.
        ''' </summary>
        Private Shared Function FamilyOf(kind As Type) As Type
            ' Walks up until the parent is AbstractType or Object. Example: a class deriving from
            ' SensorType, which derives from AbstractType, gives SensorType; AbstractType itself
            ' gives AbstractType.
            Dim t = kind
            While t.BaseType IsNot Nothing AndAlso t.BaseType IsNot GetType(AbstractType) AndAlso t.BaseType IsNot GetType(Object)
                t = t.BaseType
            End While
            Return t
        End Function

        Private Shared Sub Collect(assemblies As IEnumerable(Of Assembly))
            ' DeclaredOnly keeps a derived class from reporting its base's shared members again;
            ' NonPublic takes in private shared fields and properties.
            Const flags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.DeclaredOnly
            For Each assembly In assemblies
                For Each t In FrameworkAssemblies.TypesOf(assembly)
                    If t.ContainsGenericParameters Then Continue For
                    Dim fields As IEnumerable(Of FieldInfo)
                    Dim properties As IEnumerable(Of PropertyInfo)
                    ' A type whose members cannot be listed through reflection is skipped.
                    Try
                        fields = t.GetFields(flags).Where(Function(f) GetType(AbstractType).IsAssignableFrom(f.FieldType)).ToList()
                        properties = t.GetProperties(flags).Where(Function(p) GetType(AbstractType).IsAssignableFrom(p.PropertyType) AndAlso p.GetIndexParameters().Length = 0 AndAlso p.CanRead).ToList()
                    Catch ex As Exception
                        Continue For
                    End Try
                    For Each f In fields
                        ' The read is passed as a function, so a failing shared initializer is
                        ' caught inside Add and only drops that one member.
                        Add(Function() f.GetValue(Nothing))
                    Next
                    For Each p In properties
                        Add(Function() p.GetValue(Nothing, Nothing))
                    Next
                Next
            Next
        End Sub

        Private Shared Sub Add(getValue As Func(Of Object))
            Try
                ' TryCast drops members whose value is Nothing.
                Dim value = TryCast(getValue(), AbstractType)
                If value Is Nothing Then Return
                Dim key = Tuple.Create(FamilyOf(value.GetType()), value.Id)
                ' An existing entry is kept, so the first definition found, or a placeholder made
                ' earlier, stays for that key.
                If Not _types.ContainsKey(key) Then _types.Add(key, value)
            Catch ex As Exception
                ' A class whose shared members cannot be initialized here defines no types.
            End Try
        End Sub

    End Class

End Namespace
