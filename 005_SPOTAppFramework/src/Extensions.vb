Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports System.Text

''' <summary>
''' Provides generic extensions methods usefule in other areas of this framework.
''' </summary>
''' <remarks></remarks>
Public Module Extensions

    ''' <summary>
    ''' Provides the ability to convert nulls to empty strings (for cases where code does not handle such cases.)
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ValueOrEmpty(ByVal target As String) As String
        ' Nothing and "" both come back as String.Empty, and any other value is returned
        ' unchanged.
        If Not String.IsNullOrEmpty(target) Then Return target Else Return String.Empty
    End Function

    <Extension()>
    Public Function NullIfEmpty(ByVal target As String) As String
        If String.IsNullOrEmpty(target) Then Return Nothing Else Return target
    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal target As String) As Boolean
        Return target.ValueOrEmpty <> String.Empty
    End Function

    <Extension()>
    Public Function ReplaceCRLFWithPipe(ByVal target As String) As String
        ' Only CR+LF pairs are replaced, so a lone LF or CR passes through. Nothing gives
        ' String.Empty.
        If Not String.IsNullOrEmpty(target) Then Return target.Replace(vbCrLf, "|") Else Return String.Empty
    End Function

    <Extension()>
    Public Sub ChangeKey(Of T)(ByVal target As SortedDictionary(Of String, T), ByVal oldKey As String, ByVal newKey As String)
        If target IsNot Nothing Then
            ' This does nothing when oldKey is absent or newKey already exists, so an existing
            ' entry is never overwritten.
            If target.ContainsKey(oldKey) And Not target.ContainsKey(newKey) Then
                Dim tempT As T = target(oldKey)

                ' The entry is removed and added again because SortedDictionary keys cannot be
                ' renamed in place.
                target.Remove(oldKey)
                target.Add(newKey, tempT)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Extracts a specified resource from an assembly.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ExtractResourceBytes(ByVal target As Type, ByVal resourceName As String) As Byte()
        Using resourceStream As System.IO.Stream = target.GetTypeInfo.Assembly.GetManifestResourceStream(resourceName)
            ' An unknown manifest resource name gives Nothing and not an exception.
            If resourceStream Is Nothing Then Return Nothing

            'Create a byte array to load the information
            Dim byteArray(resourceStream.Length - 1) As Byte

            resourceStream.Read(byteArray, 0, byteArray.Length)

            Return byteArray
        End Using
    End Function

    ''' <summary>
    ''' Extracts a specified resource from an assembly.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ExtractResourceBytes(ByVal target As Assembly, ByVal resourceName As String) As Byte()
        Using resourceStream As System.IO.Stream = target.GetManifestResourceStream(resourceName)
            ' An unknown manifest resource name gives Nothing and not an exception.
            If resourceStream Is Nothing Then Return Nothing

            'Create a byte array to load the information
            Dim byteArray(resourceStream.Length - 1) As Byte

            resourceStream.Read(byteArray, 0, byteArray.Length)

            Return byteArray
        End Using
    End Function

    ''' <summary>
    ''' Returns resource string from a type's assembly.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="resourceName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ExtractResourceString(ByVal target As Type, ByVal resourceName As String) As String
        ' ASCII decoding turns every byte above 127 into '?', including the bytes of a UTF-8
        ' byte-order mark.
        Return System.Text.ASCIIEncoding.ASCII.GetString(ExtractResourceBytes(target, resourceName))
    End Function

    ''' <summary>
    ''' Extracts and returns a resource as a string.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="resourceName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ExtractResourceString(ByVal target As Assembly, ByVal resourceName As String) As String
        ' ASCII decoding turns every byte above 127 into '?', including the bytes of a UTF-8
        ' byte-order mark.
        Return System.Text.ASCIIEncoding.ASCII.GetString(ExtractResourceBytes(target, resourceName))
    End Function

    ''' <summary>
    ''' Wraps code that cannot be compiled in C# without renaming (illegal code names because of numerical starts,
    '''  invalid characters, etc).
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function RemoveInvalidMethodNameCharacters(ByVal target As String) As String
        Dim result = target

        ' Only these seven characters are replaced, and any other character, including a
        ' leading digit, passes through. For example, "a.b c" becomes "a_b_c".
        For Each s As String In {",", ".", "-", " ", ";", "~", "|"}
            result = result.Replace(s, "_")
        Next

        Return result
    End Function

    <Extension()>
    Public Sub AppendWithTab(ByVal target As StringBuilder, ByVal numberOfTabs As Integer, ByVal value As String)
        ' Zero or a negative count adds no tabs.
        If numberOfTabs > 0 Then target.Append(Convert.ToChar(9), numberOfTabs)

        target.Append(value)
    End Sub

    <Extension()>
    Public Sub Append(ByVal target As StringBuilder(), ByVal value As String)
        If target IsNot Nothing Then
            For Each sb In target
                sb.Append(value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends the passed value with tabs prepended to the front of the string (non-cumulative though).
    ''' </summary>
    ''' <param name="target">StringBuilder to append items to.</param>
    ''' <param name="numberOfTabs">Number of tabs to prepend.</param>
    ''' <param name="value">String to append.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub AppendLineWithTab(ByVal target As StringBuilder, ByVal numberOfTabs As Integer, ByVal value As String)
        ' Tabs apply to this line only and do not carry over to later appends.
        target.AppendWithTab(numberOfTabs, value)
        target.AppendLine()
    End Sub

    ''' <summary>
    ''' Constructs a string based on an IEnumerable that reads in a human-language-like way (i.e. a, b and c).
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function AsDisplayString(x As IEnumerable(Of String)) As String
        Dim xLst = x.ToList
        Dim xCount = xLst.Count

        Select Case xCount
            Case 0
                Return String.Empty
            Case 1
                Return xLst(0)
            Case 2
                Return $"{xLst(0)} and {xLst(1)}"
            Case Else
                Dim i = 0
                ' With {"a", "b", "c"}, the result is "a, b, and c". The comma appears before
                ' "and" only for three or more items.
                Dim xLen = xLst.Count
                Dim sb As New StringBuilder

                For Each c In xLst
                    i += 1

                    If i > 1 Then sb.Append(", ")
                    If i = xLen Then sb.Append("and ")

                    sb.Append(c)
                Next

                Return sb.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns a Boolean indicating whether or not the MemberInfo contains a specified Attribute.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="attributeType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function ContainsAttribute(target As MemberInfo, attributeType As Type) As Boolean
        ' Only an exact type match counts. An attribute that derives from attributeType
        ' returns False.
        For Each a As CustomAttributeData In target.CustomAttributes
            If a.AttributeType Is attributeType Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns a Boolean indicating whether or not the MemberInfo contains a specified Attribute.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="attributeType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function ContainsAttribute(target As ParameterInfo, attributeType As Type) As Boolean
        For Each a As CustomAttributeData In target.CustomAttributes
            If a.AttributeType Is attributeType Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns an attribute from the MemberInfo -or- Nothing if the Attribute does not exist.
    ''' </summary>
    ''' <typeparam name="TAttribute"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetAttribute(Of TAttribute As Attribute)(target As MemberInfo) As TAttribute
        ' The exact-type check runs first, so attributes deriving from TAttribute give Nothing
        ' even though GetCustomAttribute alone would return them.
        If target.ContainsAttribute(GetType(TAttribute)) Then
            Return target.GetCustomAttribute(Of TAttribute)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an attribute from the ParameterInfo -or- Nothing if the Attribute does not exist.
    ''' </summary>
    ''' <typeparam name="TAttribute"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetAttribute(Of TAttribute As Attribute)(target As ParameterInfo) As TAttribute
        ' The exact-type check runs first, so attributes deriving from TAttribute give Nothing
        ' even though GetCustomAttribute alone would return them.
        If target.ContainsAttribute(GetType(TAttribute)) Then
            Return target.GetCustomAttribute(Of TAttribute)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Walks up the inheritance tree and compares to a generic type definition. Does not work on interfaces.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="generic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsSubclassOfGenericType(target As Type, generic As Type) As Boolean
        ' The walk starts at target itself, so List(Of Integer) checked against List(Of )
        ' returns True. It stops before Object, so Object never matches.
        While target IsNot Nothing AndAlso target IsNot GetType(Object)
            Dim current = If(target.GetTypeInfo.IsGenericType, target.GetGenericTypeDefinition(), target)

            If generic Is current Then
                Return True
            End If

            target = target.GetTypeInfo.BaseType
        End While

        Return False
    End Function

    ''' <summary>
    ''' Checks if the System.Type provided is a subclass of the specified class.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="superClass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsSubclassOfType(ByVal target As Type, ByVal superClass As Type) As Boolean
        Dim current = target

        ' A type is not its own subclass, so equal types give False. Otherwise every base type
        ' up to the root is checked.
        If current Is superClass Then
            Return False
        Else
            Do Until current Is Nothing
                If current Is superClass Then
                    Return True
                End If

                current = current.GetTypeInfo.BaseType
            Loop

            Return False
        End If
    End Function

    ''' <summary>
    ''' Walks up the inheritance tree and returns the first TypeInfo whose generic type definition matches the
    ''' provided generic type -or- Nothing if there is none.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="generic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetGenericBaseType(target As TypeInfo, generic As Type) As TypeInfo
        While target IsNot Nothing AndAlso target IsNot GetType(Object)
            ' The comparison uses the open definition, but the constructed type is returned.
            ' For Foo deriving from MetaStoreProperty(Of String), the result is
            ' MetaStoreProperty(Of String).
            Dim current As TypeInfo = If(target.IsGenericType, target.GetGenericTypeDefinition.GetTypeInfo, target)

            If generic Is current Then
                Return target
            End If

            target = target.BaseType.GetTypeInfo
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Converts an enumerable into a string separated by commas.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function EnumerableAsString(Of T)(target As IEnumerable(Of T)) As String
        If target Is Nothing Then Return String.Empty

        ' For example, {1, 2, 3} becomes "1, 2, 3". A Nothing sequence gives an empty string.
        Return String.Join(", ", target)
    End Function

    ''' <summary>
    ''' Returns a string containing the matching enumerator string for the provided enumerator instance.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function EnumAsName(Of T)(target As T) As String
        If GetType(T).GetTypeInfo.IsEnum Then
            ' An enum value with no named member gives Nothing from GetName. A non-enum T
            ' gives String.Empty.
            Return [Enum].GetName(GetType(T), target)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns the "Value" from the EnumMember attribute.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function EnumValue(Of T)(target As T) As String
        If GetType(T).GetTypeInfo.IsEnum Then
            ' GetName gives the member name, and the field with that name is read for its
            ' EnumMemberAttribute. A Nothing Value comes back as an empty string. GetName may
            ' give a second name of the value, which carries no EnumMemberAttribute; the field
            ' of that value which carries one is read instead.
            Dim field As FieldInfo = GetType(T).GetTypeInfo.GetField([Enum].GetName(GetType(T), target))
            If field.GetAttribute(Of EnumMemberAttribute) Is Nothing Then field = If(GetType(T).GetTypeInfo.DeclaredFields.FirstOrDefault(Function(f) f.IsStatic AndAlso target.Equals(f.GetValue(Nothing)) AndAlso f.GetAttribute(Of EnumMemberAttribute) IsNot Nothing), field)
            Return field.GetAttribute(Of EnumMemberAttribute).Value.ValueOrEmpty
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Attempts to return an enumerator instance based on a string that matches it's name.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsEnumFromName(Of T As Structure)(target As String) As T
        If Not GetType(T).GetTypeInfo.IsEnum Then
            Return Nothing
        Else
            Dim returnValue As T = Nothing

            ' TryParse accepts a member name or a numeric string, and it is case-sensitive. On
            ' failure the result is the zero value of T, which cannot be told apart from a
            ' member whose value is zero.
            If Not [Enum].TryParse(target, returnValue) Then
                Return Nothing
            Else
                Return returnValue
            End If
        End If
    End Function

    ''' <summary>
    ''' Attempts to return an enumerator instance based on a string that matches it's EnumMember value, or else it's name.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsEnumFromValue(Of T As Structure)(target As String) As T
        If Not GetType(T).GetTypeInfo.IsEnum Then
            Return Nothing
        Else
            Dim returnValue As T = Nothing
            Dim field As FieldInfo = GetType(T).GetTypeInfo.DeclaredFields.FirstOrDefault(Function(f) f.IsStatic AndAlso String.Equals(f.GetAttribute(Of EnumMemberAttribute)?.Value, target))

            ' The member whose EnumMember value (as EnumValue gives it) is the target; else, as
            ' AsEnumFromName, TryParse matches names or numbers. Failure yields the zero value of T.
            If field IsNot Nothing Then
                Return CType(field.GetValue(Nothing), T)
            ElseIf Not [Enum].TryParse(target, returnValue) Then
                Return Nothing
            Else
                Return returnValue
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the type name in a incremental fashion. For instance, if the Type is a Generic type, it will output
    ''' Generic(Of T). If the Type is an Array of Integers, it will output Integer(,) depending on the array rank.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetExpandedTypeName(target As Type, Optional includeMarkup As Boolean = False) As String
        ' A Nothing type prints as "<Nothing>" and is never passed to ExpandTypeName.
        If target Is Nothing Then Return "<Nothing>"

        Dim tbuilder As New StringBuilder

        If includeMarkup Then tbuilder.Append("<html>")

        ' VB Builder
        ExpandTypeName(tbuilder, target, includeMarkup)

        If includeMarkup Then tbuilder.Append("</html>")

        Return tbuilder.ToString
    End Function

    Public Function CTypeDynamic(Of TTarget)(x As Object) As TTarget
        Try
            ' When the conversion throws, the function ends without a Return and yields the
            ' default of TTarget.
            Return CType(x, TTarget)
        Catch ex As Exception
        End Try
    End Function

    ' Uses StringBuilder to construct a human-readable class name (and in the case of Generic objects, the constraint).
    Private Sub ExpandTypeName(tbuilder As StringBuilder, t As Type, Optional includeMarkup As Boolean = False)
        ' Generic, non-Array objects...
        If t.GetTypeInfo.IsGenericType Then
            ' <Generic> - 1.1 (Start Object Style)
            If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.GenericTypeColorMarkup)

            ' The arity suffix is removed, so "Dictionary`2" becomes "Dictionary". Arguments
            ' are expanded recursively, giving, for example, Dictionary(Of String, List(Of
            ' Integer)).
            tbuilder.Append(t.Name.Split("`"c).First)

            ' </Generic> - 1.1 (End Object Style)
            If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.StandardColorMarkup)

            ' Constraint...
            tbuilder.Append("(")
            ' <Subtle/> - 1.2.1 (Start Subtle Style)
            If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.TypeColorMarkup)
            tbuilder.Append("Of ")

            Dim delimiter = String.Empty

            For Each gt In t.GetTypeInfo.GenericTypeArguments
                tbuilder.Append(delimiter)
                ExpandTypeName(tbuilder, gt, includeMarkup)

                ' The delimiter stays empty for the first argument and is ", " for every
                ' argument after it.
                If delimiter = String.Empty Then delimiter = ", "
            Next

            ' </Subtle> - 1.2.1 (End Subtle Style)
            If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.StandardColorMarkup)
            tbuilder.Append(")")
            Exit Sub
            ' Array objects...
        ElseIf t.IsArray Then
            Dim dims As New Queue(Of String)
            Dim dim_string As StringBuilder

            Do
                dim_string = New StringBuilder

                dim_string.Append("(")
                ' A rank-n array adds n-1 commas, so rank 1 gives "()" and rank 2 gives "(,)".
                dim_string.Append(","c, t.GetArrayRank - 1)
                dim_string.Append(")")

                dims.Enqueue(dim_string.ToString)

                dim_string = Nothing

                t = t.GetElementType
            Loop Until t.GetElementType Is Nothing

            If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.TypeColorMarkup)
            ' The element name is written as Type.Name, so the Int32 to Integer mapping and
            ' generic expansion do not apply here. An Integer rank-2 array prints as
            ' "Int32(,)".
            tbuilder.Append(t.Name)
            If dims.Count > 0 AndAlso includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.StandardColorMarkup)

            Do While dims.Count > 0
                tbuilder.Append(dims.Dequeue)
            Loop

            Exit Sub
        End If

        ' Vanilla...
        If includeMarkup Then tbuilder.Append(Styles.AppMethodAndTypeStyles.TypeColorMarkup)

        ' Simplify Int32 to Integer.
        Dim tn = t.Name
        If tn = "Int32" Then tn = "Integer"

        tbuilder.Append(tn)
    End Sub

End Module
