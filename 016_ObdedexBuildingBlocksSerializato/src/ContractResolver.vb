Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports Obdedex.LogWrapper
Imports System.Threading.Tasks

''' <summary>
''' Shared-only helper that writes a type's identity as attributes on an XML element and later
''' rebuilds the Type from those attributes. A type is flattened into a list of TypeNameParts. Index
''' 0 is the plain or generic base type, and any further entries are its type arguments, one level
''' deep. On reading, the list goes through assembly renaming, version replacement and namespace
''' rewrites. It is then turned into an assembly-qualified name for Type.GetType, and the result is
''' cached by that name.
''' </summary>
Public NotInheritable Class ContractResolver

#Region "Fields and Properties"
    ''' <summary>
    ''' All type attributes are written and looked up in this namespace, so an attribute with the
    ''' same local name in another namespace is ignored.
    ''' </summary>
    Public Const ContractResolverNs As String = "http://ns.obdedex.de/Serializator/Types/"
    ''' <summary>
    ''' These constants are the local-name suffixes of the attributes; generic arguments prefix them
    ''' with gen_ plus a three-digit index, e.g. gen_001name.
    ''' </summary>
    Friend Const ConstTypeName As String = "name"
    Friend Const ConstGenericIdentifier As String = "gen_"
    Friend Const ConstAssembly As String = "assembly"
    Friend Const ConstAssemblyVersion As String = "assemblyVer"
    Friend Const ConstAssemblyPubKey As String = "pubKey"
    Friend Const ConstAssemblyCulture As String = "culture"
    ''' <summary>
    ''' Separates a CLR generic name from its arity and arguments, as in Name`1[[...]]. It is used
    ''' both to build such names and to detect old-style names that still carry their arguments.
    ''' </summary>
    Friend Const GenericTypeDelimiter As Char = "`"c
    Friend Const GenericTypeDimensionDelimiter As String = "["
    ''' <summary>
    ''' Holds the assemblies registered through AddAssembly; they are looked up by simple name when
    ''' stored version numbers are replaced with the loaded ones.
    ''' </summary>
    Public Shared ReadOnly LoadedAssemblies As New AssembliesByName()
    Private Shared ReadOnly AssemblyNameCache As New AssemblyNameCache()
    ''' <summary>
    ''' Holds AssemblyNameParts already rewritten by ReplaceOldVersionNumbers. It is cleared
    ''' whenever a new assembly is registered, because its entries depend on LoadedAssemblies.
    ''' </summary>
    Private Shared ReadOnly AssemblyVersionCache As New AssemblyVersionCache()
    ''' <summary>
    ''' Maps the final assembly-qualified name to the resolved Type, so Type.GetType runs once per
    ''' distinct name.
    ''' </summary>
    Private Shared ReadOnly TypeByFullTypeNameCache As TypeByFullTypeNameCache = New TypeByFullTypeNameCache()
    ''' <summary>
    ''' Maps an old simple assembly name to a new one, applied by exact, case-sensitive key match
    ''' before the version lookup.
    ''' </summary>
    Private Shared ReadOnly ChangedAssemblyNames As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps an old full type name (namespace plus type) to a new full name, matched exactly against
    ''' each part's TypeName.
    ''' </summary>
    Private Shared ReadOnly ChangedTypeNamespace As New Dictionary(Of String, String)
    Private Shared ReadOnly Log As New Logger("Obdedex.BuildingBlocks.Serializator.ContractResolver")
#End Region
    ''' <summary>
    ''' Registers an assembly rename; calling again with the same old name replaces the earlier
    ''' target.
    ''' </summary>
    Public Shared Sub AddChangedAssemblyName(oldName As String, newName As String)
        If Not ChangedAssemblyNames.ContainsKey(oldName) Then
            ChangedAssemblyNames.Add(oldName, newName)
        Else
            ChangedAssemblyNames(oldName) = newName
        End If
    End Sub

    ''' <summary>
    ''' Registers a moved type by its full name; a later call for the same old name wins.
    ''' </summary>
    Public Shared Sub AddChangedTypeNamespace(oldTypeWithNamespace As String, newTypeWithNamespace As String)
        If Not ChangedTypeNamespace.ContainsKey(oldTypeWithNamespace) Then
            ChangedTypeNamespace.Add(oldTypeWithNamespace, newTypeWithNamespace)
        Else
            ChangedTypeNamespace(oldTypeWithNamespace) = newTypeWithNamespace
        End If
    End Sub

    ''' <summary>
    ''' Registering the same assembly twice does nothing. A new registration drops the cached
    ''' version rewrites, so later resolutions can pick up this assembly's version and token.
    ''' </summary>
    Public Shared Sub AddAssembly(assembly As Assembly)
        If LoadedAssemblies.Contains(assembly) Then
            Return
        End If
        LoadedAssemblies.Add(assembly)
        AssemblyVersionCache.Clear()
    End Sub

    ''' <summary>
    ''' Reads the type attributes of the element the reader is positioned on and returns the
    ''' matching Type. It throws ContractResolverException when the base name attribute is missing
    ''' or empty, or when the name cannot be resolved.
    ''' </summary>
    Public Shared Function ResolveCurrentNode(reader As XmlReader) As Type
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        If Not IsATypedNode(reader) Then
            Throw New ContractResolverException(String.Format(CultureInfo.InvariantCulture, "No or wrong attributes in current node: {0} (NS: {1})", reader.Name, reader.NamespaceURI))
        End If
        Return ResolveCurrentNode(CreateTypeNameParts(reader))
    End Function

    ''' <summary>
    ''' Order matters here. Splitting comes first, so arguments embedded in an old-style name become
    ''' parts that the later steps can see. Assembly renames run before version replacement, because
    ''' LoadedAssemblies is searched by the new simple name. The namespace rewrite touches only
    ''' TypeName, so it can come last.
    ''' </summary>
    Friend Shared Function ResolveCurrentNode(typeNameParts As IList(Of TypeNameParts)) As Type
        typeNameParts = SplitNonSplittedGenerics(typeNameParts)
        ReplaceOldAssemblyName(typeNameParts)
        ReplaceOldVersionNumbers(typeNameParts)
        ReplaceOldTypeNamespace(typeNameParts)

        Return EvaluateType(typeNameParts)
    End Function

    ''' <summary>
    ''' Rewrites only the simple assembly name; version, key and culture stay as read until
    ''' ReplaceOldVersionNumbers runs.
    ''' </summary>
    Private Shared Sub ReplaceOldAssemblyName(typeNameParts As IEnumerable(Of TypeNameParts))
        For Each part In typeNameParts
            Dim assemblyName = part.Assembly.Name
            If assemblyName IsNot Nothing AndAlso ChangedAssemblyNames.ContainsKey(assemblyName) Then
                part.Assembly.Name = ChangedAssemblyNames(assemblyName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches the whole namespace-qualified name, e.g. a mapping from Old.Ns.Foo to New.Ns.Foo, so
    ''' registering a bare namespace has no effect on the types inside it.
    ''' </summary>
    Private Shared Sub ReplaceOldTypeNamespace(typeNameParts As IEnumerable(Of TypeNameParts))
        For Each part In typeNameParts
            Dim typeNamespace = part.TypeName
            If ChangedTypeNamespace.ContainsKey(typeNamespace) Then
                part.TypeName = ChangedTypeNamespace(typeNamespace)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Probe used before ResolveCurrentNode. It returns true only when the element has attributes
    ''' and the base name attribute in ContractResolverNs is non-empty. It still reads all the
    ''' indexed generic attributes, but their content does not change the answer.
    ''' </summary>
    Public Shared Function IsATypedNode(reader As XmlReader) As Boolean
        If Not reader.HasAttributes Then
            Return False
        End If
        Dim typeNameParts = New List(Of TypeNameParts)()
        Dim baseTypeName As TypeNameParts = ExtractBaseTypeName(reader)
        typeNameParts.Add(baseTypeName)
        typeNameParts.AddRange(ExtractGenericTypeNames(reader))
        If typeNameParts.Count = 0 Then
            Return False
        End If
        If String.IsNullOrEmpty(typeNameParts.First().TypeName) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Entry point for writing. It flattens the type into parts, rejecting nested generic
    ''' arguments, and writes them onto the element currently open in the writer. It must therefore
    ''' be called after the start element and before any content.
    ''' </summary>
    Public Shared Sub AddLiberalTypeAttributes(type As Type, writer As XmlWriter)
        If type Is Nothing Then Throw New ArgumentNullException("type")
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        AddLiberalTypeAttributes(CreateTypeNameParts(type), writer)
    End Sub

    ''' <summary>
    ''' Part 0 gets unprefixed attributes, and part i gets gen_ plus i as three digits; e.g. i = 2
    ''' writes gen_002name, gen_002assembly and so on. The limit keeps the index at three digits,
    ''' which is the width ExtractGenericTypeNames looks for.
    ''' </summary>
    Friend Shared Sub AddLiberalTypeAttributes(typeNameParts As IList(Of TypeNameParts), writer As XmlWriter)
        For i = 0 To typeNameParts.Count - 1
            If i = 0 Then
                WriteAttributes(writer, typeNameParts(i), "")
            Else
                If i > 999 Then Throw New ContractResolverException("There are not more than 1000 generics allowed.")

                WriteAttributes(writer, typeNameParts(i), ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assembly attributes are written only when the part has assembly info. Values go out as they
    ''' are, while the reader passes each one through XmlConvert.DecodeName, so values without
    ''' _xHHHH_ sequences come back unchanged.
    ''' </summary>
    Private Shared Sub WriteAttributes(writer As XmlWriter, typeNamePart As TypeNameParts, prefix As String)
        writer.WriteAttributeString(prefix & ConstTypeName, ContractResolverNs, typeNamePart.TypeName)
        If Not typeNamePart.Assembly Is Nothing Then
            writer.WriteAttributeString(prefix & ConstAssembly, ContractResolverNs, typeNamePart.Assembly.Name)
            writer.WriteAttributeString(prefix & ConstAssemblyVersion, ContractResolverNs, typeNamePart.Assembly.AssemblyVersion)
            writer.WriteAttributeString(prefix & ConstAssemblyPubKey, ContractResolverNs, typeNamePart.Assembly.AssemblyKey)
            writer.WriteAttributeString(prefix & ConstAssemblyCulture, ContractResolverNs, typeNamePart.Assembly.AssemblyCulture)
        End If
    End Sub

    ''' <summary>
    ''' Two threads that miss the cache at the same time both call Type.GetType, and TryAdd keeps
    ''' the first stored result. A failed lookup throws before anything is cached, so it is tried
    ''' again on the next call.
    ''' </summary>
    Private Shared Function EvaluateType(typeNameParts As IList(Of TypeNameParts)) As Type
        Dim fullTypeName = GetFullTypeName(typeNameParts)
        If Not TypeByFullTypeNameCache.ContainsKey(fullTypeName) Then
            Dim typeFromName = GetTypeFromName(fullTypeName)
            TypeByFullTypeNameCache.TryAdd(fullTypeName, typeFromName)

            Return typeFromName
        Else
            Return TypeByFullTypeNameCache(fullTypeName)
        End If
    End Function

    ''' <summary>
    ''' Type.GetType with throwOnError False returns Nothing for an unknown type; that case is
    ''' logged and turned into a ContractResolverException.
    ''' </summary>
    Private Shared Function GetTypeFromName(typeName As String) As Type
        Dim foundType As Type = GetTypeFromNameWithExceptionHandling(typeName)
        If foundType Is Nothing Then
            Log.[Error]("Cannot resolve type from name: {0}", GetExceptionMessage(typeName))
            Throw New ContractResolverException(GetExceptionMessage(typeName))
        Else
            Return foundType
        End If
    End Function

    ''' <summary>
    ''' Exceptions that Type.GetType still raises, such as when an assembly is found but cannot be
    ''' loaded, are logged with the original exception and rethrown wrapped.
    ''' </summary>
    Private Shared Function GetTypeFromNameWithExceptionHandling(typeName As String) As Type
        Try
            Return Type.GetType(typeName, False)
        Catch ex As Exception
            Log.Log(LogLevel.[Error], ex, "Cannot resolve type from name: {0}", GetExceptionMessage(typeName))
            Throw New ContractResolverException(GetExceptionMessage(typeName), ex)
        End Try
    End Function

    Private Shared Function GetExceptionMessage(typeName As String) As String
        Return String.Format(CultureInfo.InvariantCulture, "Could not find type {0}", typeName)
    End Function

    Private Shared Function GetFullTypeName(typeNameParts As IList(Of TypeNameParts)) As String
        Dim fullTypeName As StringBuilder = New StringBuilder()
        Dim partCount As Integer = typeNameParts.Count
        If partCount <= 0 Then
            Throw New ContractResolverException(String.Format(CultureInfo.InvariantCulture, "No type information found."))
        ElseIf partCount = 1 Then
            fullTypeName.Append(typeNameParts.First().TypeName)
            If Not typeNameParts.First().Assembly Is Nothing AndAlso Not String.IsNullOrEmpty(typeNameParts.First().Assembly.Name) Then
                fullTypeName.Append(", ")
                fullTypeName.Append(typeNameParts.First().Assembly.GetAssemblyNameString())
            End If
        Else
            fullTypeName = GetFullTypeNameForGenericTypes(typeNameParts)
        End If
        Return fullTypeName.ToString()
    End Function

    ''' <summary>
    ''' Recreates CLR generic syntax from the flattened list, deriving the arity from the part
    ''' count. Parts Ns.Box (Lib), Ns.A (LibA) and Ns.B (LibB) give Ns.Box`2[[Ns.A, LibA,
    ''' ...],[Ns.B, LibB, ...]], Lib, ..., where each ... is the rest of that assembly's display
    ''' name. The outer assembly is the one of part 0.
    ''' </summary>
    Private Shared Function GetFullTypeNameForGenericTypes(typeNameParts As IList(Of TypeNameParts)) As StringBuilder
        Dim fullTypeName As StringBuilder = New StringBuilder()
        fullTypeName.Append(typeNameParts.First().TypeName)
        fullTypeName.Append(GenericTypeDelimiter)
        fullTypeName.Append(typeNameParts.Count - 1)
        fullTypeName.Append("[")
        ' Each argument is wrapped in its own brackets, so the commas inside its
        ' assembly-qualified name stay apart from the comma between arguments.
        For i = 1 To typeNameParts.Count - 1
            If i > 1 Then
                fullTypeName.Append(",")
            End If
            fullTypeName.Append("[")
            fullTypeName.Append(typeNameParts(i).TypeName)
            If Not typeNameParts(i).Assembly Is Nothing Then
                fullTypeName.Append(", ")
                fullTypeName.Append(typeNameParts(i).Assembly.GetAssemblyNameString())
            End If
            fullTypeName.Append("]")
        Next
        fullTypeName.Append("], ")
        fullTypeName.Append(typeNameParts.First().Assembly.GetAssemblyNameString())
        Return fullTypeName
    End Function

    ''' <summary>
    ''' Part 0 takes the assembly of the type itself. For a generic type, its name is cut at the
    ''' backtick and one part per type argument follows. For example, a Dictionary of String to
    ''' Integer gives System.Collections.Generic.Dictionary, System.String and System.Int32, each
    ''' with its own assembly.
    ''' </summary>
    Private Shared Function CreateTypeNameParts(type As Type) As List(Of TypeNameParts)
        Dim typePartsList = New List(Of TypeNameParts)()
        Dim basePart = New TypeNameParts()
        AddAssemblyInfos(type.Assembly, basePart)

        typePartsList.Add(basePart)
        If type.IsGenericType Then
            basePart.TypeName = GetBaseName(type)
            typePartsList.AddRange(GetGenericParts(type))
        Else
            basePart.TypeName = type.FullName
        End If
        Return typePartsList
    End Function

    ''' <summary>
    ''' Arguments are flattened only one level deep. A generic argument would need nesting that the
    ''' attribute format cannot express, so it is rejected with ArgumentException.
    ''' </summary>
    Private Shared Function GetGenericParts(type As Type) As IEnumerable(Of TypeNameParts)
        Dim genericParts = New List(Of TypeNameParts)()
        For Each gType As Type In type.GetGenericArguments()
            If gType.IsGenericType Then
                Throw New ArgumentException("Nested generic types are not supported!", "type")
            End If
            genericParts.AddRange(CreateTypeNameParts(gType))
        Next
        Return genericParts
    End Function

    ''' <summary>
    ''' The full name of a closed generic looks like Ns.Box`1[[...]], so the text before the first
    ''' backtick is the bare name.
    ''' </summary>
    Private Shared Function GetBaseName(type As Type) As String
        Return type.FullName.Split("`"c).First()
    End Function

    ''' <summary>
    ''' All parts from the same assembly share one cached AssemblyNameParts instance, which is
    ''' reused for every type from that assembly.
    ''' </summary>
    Private Shared Sub AddAssemblyInfos(ass As Assembly, part As TypeNameParts)
        If Not AssemblyNameCache.ContainsKey(ass) Then
            AssemblyNameCache.Add(ass)
        End If

        part.Assembly = AssemblyNameCache(ass)
    End Sub

    ''' <summary>
    ''' Formats the token as lowercase hex, two digits per byte (byte 10 becomes 0a), matching the
    ''' PublicKeyToken= form of an assembly display name.
    ''' </summary>
    Friend Shared Function GetPublicKeyString(ass As Assembly) As String
        Dim pubKeyString = New StringBuilder()
        For Each b As Byte In ass.GetName().GetPublicKeyToken()
            pubKeyString.Append(b.ToString("x2", CultureInfo.InvariantCulture))
        Next
        Return pubKeyString.ToString()
    End Function

    ''' <summary>
    ''' Unlike IsATypedNode, a missing base name attribute throws here instead of returning false.
    ''' </summary>
    Private Shared Function CreateTypeNameParts(reader As XmlReader) As List(Of TypeNameParts)
        Dim typeNameParts = New List(Of TypeNameParts)()
        Dim currentPart As TypeNameParts = ExtractBaseTypeName(reader)
        CheckTypeNameParts(currentPart)
        typeNameParts.Add(currentPart)
        typeNameParts.AddRange(ExtractGenericTypeNames(reader))
        Return typeNameParts
    End Function

    ''' <summary>
    ''' A missing attribute gives Nothing, which DecodeName passes through. The four-argument
    ''' constructor stores the culture field directly, so an absent culture stays Nothing rather
    ''' than neutral. GetAssemblyNameString still writes Culture=neutral in that case.
    ''' </summary>
    Private Shared Function ExtractBaseTypeName(reader As XmlReader) As TypeNameParts
        Dim part = New TypeNameParts()
        Dim assemblyName As String = XmlConvert.DecodeName(reader.GetAttribute(ConstAssembly, ContractResolverNs))
        Dim assemblyVersion As String = XmlConvert.DecodeName(reader.GetAttribute(ConstAssemblyVersion, ContractResolverNs))
        Dim pubKey As String = XmlConvert.DecodeName(reader.GetAttribute(ConstAssemblyPubKey, ContractResolverNs))
        Dim assemblyCulture As String = XmlConvert.DecodeName(reader.GetAttribute(ConstAssemblyCulture, ContractResolverNs))
        part.TypeName = XmlConvert.DecodeName(reader.GetAttribute(ConstTypeName, ContractResolverNs))
        part.Assembly = New AssemblyNameParts(assemblyName,
                                                 assemblyVersion,
                                                 pubKey, assemblyCulture)
        Return part
    End Function

    Private Shared Sub CheckTypeNameParts(typeNameParts As TypeNameParts)
        If typeNameParts.TypeName Is Nothing Then
            Throw New ContractResolverException(String.Format(CultureInfo.InvariantCulture, "The attribute for the type name is not existing in current node.)"))
        End If
    End Sub

    ''' <summary>
    ''' Reads gen_001, gen_002 and so on in order, and stops at the first index whose name attribute
    ''' is missing or empty, so a gap ends the list. These parts use the parameterless
    ''' AssemblyNameParts, whose setter keeps the neutral culture when the culture attribute is
    ''' absent.
    ''' </summary>
    Private Shared Function ExtractGenericTypeNames(reader As XmlReader) As IEnumerable(Of TypeNameParts)
        Dim genericTypeNameParts = New List(Of TypeNameParts)()
        Dim i As Integer = 1
        While GenericTypeWithIndexIsAvailable(reader, i)
            Dim typeNameParts As TypeNameParts = New TypeNameParts()
            typeNameParts.TypeName = XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture) & ConstTypeName, ContractResolverNs))
            If typeNameParts.TypeName Is Nothing Then
                Throw New ContractResolverException(String.Format(CultureInfo.InvariantCulture, "The attribute for the type name is not existing in current node: {0} (NS: {1})", reader.Name, reader.NamespaceURI))
            End If
            typeNameParts.Assembly = New AssemblyNameParts()
            With typeNameParts.Assembly
                .Name = XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture) & ConstAssembly, ContractResolverNs))
                .AssemblyVersion = XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture) & ConstAssemblyVersion, ContractResolverNs))
                .AssemblyKey = XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture) & ConstAssemblyPubKey, ContractResolverNs))
                .AssemblyCulture = XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier & i.ToString("D3", CultureInfo.InvariantCulture) & ConstAssemblyCulture, ContractResolverNs))
            End With

            genericTypeNameParts.Add(typeNameParts)
            i += 1
        End While
        Return genericTypeNameParts
    End Function

    ''' <summary>
    ''' Probes only the name attribute for index x; the other attributes of that index may be
    ''' absent.
    ''' </summary>
    Private Shared Function GenericTypeWithIndexIsAvailable(reader As XmlReader, x As Integer) As Boolean
        If Not String.IsNullOrEmpty(XmlConvert.DecodeName(reader.GetAttribute(ConstGenericIdentifier &
                                                                              x.ToString("D3", CultureInfo.InvariantCulture) &
                                                                              ConstTypeName, ContractResolverNs))) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Prevents instances; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Handle old types"

    ''' <summary>
    ''' Expands names that still carry a CLR generic argument list after the backtick into separate
    ''' parts. Such a name is accepted only as the first part; if any part was already added, the
    ''' name counts as nested and an exception is thrown. Parts without a backtick are kept
    ''' unchanged.
    ''' </summary>
    Private Shared Function SplitNonSplittedGenerics(typeNameParts As IEnumerable(Of TypeNameParts)) As List(Of TypeNameParts)
        Dim result As New List(Of TypeNameParts)

        For Each part In typeNameParts
            If part.TypeName.Contains(GenericTypeDelimiter) Then
                If result.Count Then
                    Throw New ContractResolverException("Nested generic types not allowed: " & part.TypeName)
                End If
                result.AddRange(SplitPart(part))
            Else
                result.Add(part)
            End If
        Next
        Return result
    End Function

    Private Shared Function SplitPart(part As TypeNameParts) As IEnumerable(Of TypeNameParts)
        Dim result As New List(Of TypeNameParts)
        Dim genericTypeParts As New TypeNameParts
        Dim nameAndArguments = part.TypeName.Split(GenericTypeDelimiter)
        genericTypeParts.TypeName = nameAndArguments.First.Trim()
        genericTypeParts.Assembly = part.Assembly
        result.Add(genericTypeParts)
        ' Splitting 1[[Ns.A, LibA, ...]] on [ yields 1, an empty string, then one entry per
        ' argument, which is why the loop starts at index 2. With two arguments the entries are
        ' "A, LA]," and "B, LB]]", and trimming commas and brackets at the ends leaves the bare
        ' argument.
        Dim argumentTexts = nameAndArguments.Last.Split(GenericTypeDimensionDelimiter)
        For i = 2 To argumentTexts.Count - 1
            Dim params = argumentTexts(i).Trim(",", "]").Split(",")
            genericTypeParts = New TypeNameParts
            genericTypeParts.TypeName = params.First.Trim()
            genericTypeParts.Assembly = New AssemblyNameParts()
            ' Each argument needs at least a type name and an assembly name, because params(1) is
            ' read unconditionally. The fixed offsets skip " Version=" (9 chars), " Culture=" (9)
            ' and " PublicKeyToken=" (16), so they rely on the comma-space layout and on this
            ' field order.
            genericTypeParts.Assembly.Name = params(1).Trim()
            If params.Count >= 3 Then genericTypeParts.Assembly.AssemblyVersion = params(2).Substring(9).Trim()
            If params.Count >= 4 Then genericTypeParts.Assembly.AssemblyCulture = params(3).Substring(9).Trim()
            If params.Count >= 5 Then genericTypeParts.Assembly.AssemblyKey = params(4).Substring(16).Trim()
            result.Add(genericTypeParts)
        Next
        Return result
    End Function
#End Region

#Region "Update AssemblyVersion info"
    ''' <summary>
    ''' Runs over the parts in parallel. Each part either takes the cached rewritten
    ''' AssemblyNameParts or has its own object rewritten from the loaded assembly and added to the
    ''' cache. Parts without an assembly name are left alone.
    ''' </summary>
    Private Shared Sub ReplaceOldVersionNumbers(typeNameParts As IEnumerable(Of TypeNameParts))
        Parallel.ForEach(typeNameParts, Sub(part)
                                            Dim originalAssembly As AssemblyNameParts = part.Assembly
                                            If originalAssembly Is Nothing OrElse originalAssembly.Name Is Nothing Then Return
                                            If AssemblyVersionCache.Contains(originalAssembly) Then
                                                part.Assembly = AssemblyVersionCache(originalAssembly)
                                                Return
                                            End If

                                            Dim updatedAssembly = GetOrCreate(originalAssembly)
                                            If updatedAssembly IsNot Nothing Then
                                                part.Assembly = updatedAssembly
                                            End If
                                        End Sub)
    End Sub

    ''' <summary>
    ''' ReplaceVersionNumberInAssemblyName updates the given object in place and returns it, so the
    ''' cached entry and part.Assembly are the same instance.
    ''' </summary>
    Private Shared Function GetOrCreate(assemblyNameParts As AssemblyNameParts) As AssemblyNameParts
        Dim updatedAssembly As AssemblyNameParts = ReplaceVersionNumberInAssemblyName(assemblyNameParts)
        If updatedAssembly IsNot Nothing Then
            AssemblyVersionCache.TryAdd(updatedAssembly)
        End If

        Return updatedAssembly
    End Function

    ''' <summary>
    ''' When an assembly with this simple name is registered, its version always replaces the stored
    ''' one, and its token replaces the stored key when they differ. The culture is left as read. If
    ''' no such assembly is registered, the stored values are kept and only a log entry is written.
    ''' </summary>
    Private Shared Function ReplaceVersionNumberInAssemblyName(assemblyNameParts As AssemblyNameParts) As AssemblyNameParts
        Dim a As Assembly = Nothing
        If IsAssemblyLoaded(assemblyNameParts.Name, a) Then
            Dim key = GetPublicKeyString(a)
            If key = assemblyNameParts.AssemblyKey Then
                assemblyNameParts.AssemblyVersion = a.GetName().Version.ToString()
            Else
                assemblyNameParts.AssemblyKey = key
                assemblyNameParts.AssemblyVersion = a.GetName().Version.ToString()
            End If
        Else
            Log.Fatal("Clould not find version info for assembly {0}. Used version is {1}. Maybe the assembly is not loaded?.", assemblyNameParts.Name, assemblyNameParts.AssemblyVersion)
        End If

        Return assemblyNameParts
    End Function

    ''' <summary>
    ''' The lookup is by simple name only, so the requested version, key and culture do not
    ''' influence which registered assembly is chosen.
    ''' </summary>
    Private Shared Function IsAssemblyLoaded(name As String, ByRef a As Assembly) As Boolean
        If LoadedAssemblies.Contains(name) Then
            a = LoadedAssemblies(name)
            Return True
        End If
        Return False
    End Function
#End Region

End Class

''' <summary>
''' One entry of the flattened type list: a namespace-qualified name without generic arguments, plus
''' the identity of its assembly.
''' </summary>
Friend Class TypeNameParts
    Public Property TypeName As String
    Public Property Assembly As AssemblyNameParts
End Class

''' <summary>
''' Assembly identity held as separate strings; it is mutable so that renames and version rewrites
''' can edit it in place.
''' </summary>
Public Class AssemblyNameParts
    Public Property Name As String
    Public Property AssemblyVersion As String
    Public Property AssemblyKey As String

    ''' <summary>
    ''' Defaults to neutral; the setter ignores Nothing and empty values, so the default survives
    ''' missing input.
    ''' </summary>
    Private _assemblyCulture As String = "neutral"
    Public Property AssemblyCulture As String
        Get
            Return _assemblyCulture
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                _assemblyCulture = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Captures a loaded assembly's simple name, version and lowercase hex token; the culture is
    ''' left at neutral.
    ''' </summary>
    Public Sub New(assembly As Assembly)
        If assembly Is Nothing Then Throw New ArgumentNullException("assembly")
        Name = assembly.GetName().Name
        AssemblyVersion = assembly.GetName().Version.ToString()
        AssemblyKey = ContractResolver.GetPublicKeyString(assembly)
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(assemblyName As String, assemblyVersion As String,
                   assemblyKey As String, culture As String)
        Name = assemblyName
        Me.AssemblyVersion = assemblyVersion
        Me.AssemblyKey = assemblyKey
        _assemblyCulture = culture
    End Sub

    Public Function GetAssemblyNameString() As String
        Dim stringBuilder As New StringBuilder()
        If Not String.IsNullOrEmpty(Name) Then stringBuilder.Append(Name)
        If Not String.IsNullOrEmpty(AssemblyVersion) Then
            stringBuilder.Append(", Version=")
            stringBuilder.Append(AssemblyVersion)
        End If
        If Not String.IsNullOrEmpty(AssemblyCulture) Then
            stringBuilder.Append(", Culture=")
            stringBuilder.Append(AssemblyCulture)
        Else
            stringBuilder.Append(", Culture=neutral")
        End If
        If Not String.IsNullOrEmpty(AssemblyKey) Then
            stringBuilder.Append(", PublicKeyToken=")
            stringBuilder.Append(AssemblyKey)
        End If
        Return stringBuilder.ToString()
    End Function
End Class

''' <summary>
''' Raised for any failure to read or resolve type attributes; the protected constructor lets
''' runtime serialization rebuild the exception.
''' </summary>
<Serializable>
Public Class ContractResolverException
    Inherits Exception
    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerEx As Exception)
        MyBase.New(message, innerEx)
    End Sub

    Protected Sub New(serializationInfo As SerializationInfo, streamingContext As StreamingContext)
        MyBase.New(serializationInfo, streamingContext)
    End Sub
End Class
