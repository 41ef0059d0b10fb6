' Holds one typed setting whose values are kept as separate entries per level, level specifier and
' tag, and resolves the effective entry from the runtime context. Each constructor installs JSON
' serializer and deserializer delegates and the display/element converters. Initialize then wires
' context, root and parent, finds public properties and fields of MetaStoreNode type by
' reflection, and rebuilds ChildNodes in ordinal order. All setters locate or append entries
' through GetOrCreateValueAtLevel, and readers go through ValueAtLevel or AllValuesAtLevel, which
' search context levels from 12 down to 1 and then fall back to root. Value, DisplayValue, the
' widening conversion and the equality operators all read the context-resolved entry, so Context
' must be set before they are used, or a NullReferenceException is thrown.
Imports System.Reflection
Imports Newtonsoft.Json

''' <summary>
''' Generic over the element type TValue; each entry in Values is a MetaStoreValue(Of TValue)
''' constructed with this property.
''' </summary>
Public MustInherit Class MetaStoreProperty(Of TValue)
  Inherits MetaStoreNode

  ''' <summary>
  ''' Parameterless constructor, which Initialize relies on when it creates missing child members
  ''' with Activator.CreateInstance. Only the delegates are set here; InstanceID stays Guid.Empty,
  ''' so Initialize returns a fail result unless InstanceID is assigned first.
  ''' </summary>
  Sub New()
    ' Serializes only the entry's element, so an Integer 5 becomes the text 5 and a String a
    ' becomes the quoted text "a"; level, tag and kind are not part of the JSON.
    Me.Serializer = Function(v As MetaStoreValue(Of TValue))
                      Return JsonConvert.SerializeObject(v.Value)
                    End Function
    Me.Deserializer = Function(d As String) As TValue
                        Return JsonConvert.DeserializeObject(Of TValue)(d)
                      End Function

    ' Branches on TValue, not on the runtime type of v. Strings go through Convert.ToString, which
    ' yields an empty string for Nothing; byte arrays show only their length, so three bytes
    ' display as <Byte Array> (Length:3). The final branch calls ToString on the boxed value, so
    ' it needs a non-null element.
    Me.ElementToDisplayConverter = Function(v As TValue) As String
                                     Dim type As Type = GetType(TValue)
                                     If type Is GetType(String) Then
                                       Return Convert.ToString(CObj(v))
                                     ElseIf type Is GetType(Object) Then
                                       Return CObj(v).ToString()
                                     ElseIf type Is GetType(Guid) Then
                                       ' This reads Me.Value, the context-resolved element of the
                                       ' property, not v, so it goes through ValueAtLevel and
                                       ' needs Context. Guid.Empty is shown as an empty string,
                                       ' which the reverse converter maps back to Guid.Empty.
                                       If Me.Value Is Nothing OrElse Guid.Parse(CObj(v).ToString()) = Guid.Empty Then
                                         Return String.Empty
                                       Else
                                         Return Guid.Parse(CObj(v).ToString()).ToString
                                       End If

                                     ElseIf type Is GetType(Byte()) Then
                                       If v Is Nothing Then
                                         Return "<Byte Array> (Empty)"
                                       Else
                                         Return String.Format("<Byte Array> (Length:{0})", CType(CObj(v), Byte()).Length)
                                       End If

                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso type.Namespace.Equals("System") Then
                                       ' Covers primitives such as Integer, Boolean and Double;
                                       ' Convert.ToString formats with the current culture, so a
                                       ' Double 1.5 may display as 1,5.
                                       Return Convert.ToString(CObj(v))
                                     Else
                                       Return CObj(v).ToString()
                                     End If
                                   End Function

    ' Inverse of ElementToDisplayConverter; the second argument c is not read by this delegate.
    Me.DisplayToElementConverter = Function(display As String, c As MetaStoreValue(Of TValue)) As TValue
                                     Dim valType As Type = GetType(TValue)

                                     If valType Is GetType(Object) Then
                                       Throw New InvalidCastException("Cannot convert string to System.Object")
                                     ElseIf valType Is GetType(Guid) Then
                                       ' Empty display text round-trips to Guid.Empty, matching
                                       ' the display side that renders Guid.Empty as an empty
                                       ' string.
                                       If display.ValueOrEmpty = String.Empty Then
                                         Return CTypeDynamic(Of TValue)(Guid.Empty)
                                       Else
                                         ' Guid.Parse throws FormatException for malformed text;
                                         ' the exception reaches the caller unchanged.
                                         Return CTypeDynamic(Of TValue)(Guid.Parse(display))
                                       End If
                                     ElseIf valType Is GetType(String) Then
                                       Return CTypeDynamic(Of TValue)(display)
                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso valType.Namespace.Equals("System") Then
                                       ' CTypeDynamic uses Visual Basic runtime conversion, so
                                       ' "42" becomes Integer 42 and "True" becomes Boolean True;
                                       ' text that cannot convert throws InvalidCastException.
                                       Return CTypeDynamic(Of TValue)(display)
                                     Else
                                       ' Decimal, DateTime and Byte() are not primitives, so they
                                       ' land here and cannot be edited as text through this
                                       ' converter.
                                       Throw New InvalidCastException(String.Format("Converting from String to {0} is invalid at the present time.", GetType(TValue).Name))
                                     End If
                                   End Function

  End Sub

  ''' <summary>
  ''' Chains to the instance-ID constructor for delegates and metadata, then stores rootValue as the
  ''' root entry with empty specifier and tag.
  ''' </summary>
  Sub New(ByVal instanceID As Guid, _
          ByVal rootValue As TValue, _
          Optional ByVal caption As String = "", _
          Optional ByVal allowedValues As IEnumerable(Of TValue) = Nothing, _
          Optional ByVal description As String = "", _
          Optional ByVal target As PropertyTarget = PropertyTarget.All,
          Optional ByVal isRequired As Boolean = False)
    Me.New(instanceID, caption, allowedValues, description, target, isRequired)
    Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
  End Sub

  ''' <summary>
  ''' Main constructor: sets the same delegates as the other constructors, then metadata, then the
  ''' optional allowed values.
  ''' </summary>
  Sub New(ByVal instanceID As Guid, _
      Optional ByVal caption As String = "", _
      Optional ByVal allowedValues As IEnumerable(Of TValue) = Nothing, _
      Optional ByVal description As String = "", _
      Optional ByVal target As PropertyTarget = PropertyTarget.All,
      Optional ByVal isRequired As Boolean = False)

    Me.Serializer = Function(v As MetaStoreValue(Of TValue))
                      Return JsonConvert.SerializeObject(v.Value)
                    End Function
    Me.Deserializer = Function(d As String) As TValue
                        Return JsonConvert.DeserializeObject(Of TValue)(d)
                      End Function

    Me.ElementToDisplayConverter = Function(v As TValue) As String
                                     Dim type As Type = GetType(TValue)
                                     If type Is GetType(String) Then
                                       Return Convert.ToString(CObj(v))
                                     ElseIf type Is GetType(Object) Then
                                       Return CObj(v).ToString()
                                     ElseIf type Is GetType(Guid) Then
                                       If Me.Value Is Nothing OrElse Guid.Parse(CObj(v).ToString()) = Guid.Empty Then
                                         Return String.Empty
                                       Else
                                         Return Guid.Parse(CObj(v).ToString()).ToString
                                       End If

                                     ElseIf type Is GetType(Byte()) Then
                                       If v Is Nothing Then
                                         Return "<Byte Array> (Empty)"
                                       Else
                                         Return String.Format("<Byte Array> (Length:{0})", CType(CObj(v), Byte()).Length)
                                       End If

                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso type.Namespace.Equals("System") Then
                                       Return Convert.ToString(CObj(v))
                                     Else
                                       Return CObj(v).ToString()
                                     End If
                                   End Function

    Me.DisplayToElementConverter = Function(display As String, c As MetaStoreValue(Of TValue)) As TValue
                                     Dim valType As Type = GetType(TValue)
                                     If valType Is GetType(Object) Then
                                       Throw New InvalidCastException("Cannot convert string to System.Object")
                                     ElseIf valType Is GetType(Guid) Then
                                       If display.ValueOrEmpty = String.Empty Then
                                         Return CTypeDynamic(Of TValue)(Guid.Empty)
                                       Else
                                         Return CTypeDynamic(Of TValue)(Guid.Parse(display))
                                       End If
                                     ElseIf valType Is GetType(String) Then
                                       Return CTypeDynamic(Of TValue)(display)
                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso valType.Namespace.Equals("System") Then
                                       Return CTypeDynamic(Of TValue)(display)
                                     Else
                                       Throw New InvalidCastException(String.Format("Converting from String to {0} is invalid at the present time.", GetType(TValue).Name))
                                     End If
                                   End Function

    Me.InstanceID = instanceID
    Me.Caption = caption
    Me.Description = description
    Me.PropertyTarget = target
    Me.IsRequired = isRequired

    ' AllowedValues stays Nothing when no list is given; SetAllowedValues creates it lazily. Each
    ' allowed element becomes a detached root-level SpecifiedValue entry and is not added to
    ' Values.
    If allowedValues IsNot Nothing Then
      Me.AllowedValues = New List(Of MetaStoreValue(Of TValue))
      Me.AllowedValues.AddRange(If(allowedValues Is Nothing, Nothing, allowedValues.Select(Function(av) Me.NewValue(ValueLevel.Root, String.Empty, av, String.Empty))))
    End If
  End Sub


  ''' <summary>
  ''' Appends rather than replaces, so calling it twice with the same elements lists each allowed
  ''' value twice.
  ''' </summary>
  Public Sub SetAllowedValues(ByVal elements As IEnumerable(Of TValue))
    If Me.AllowedValues Is Nothing Then Me.AllowedValues = New List(Of MetaStoreValue(Of TValue))
    Me.AllowedValues.AddRange(If(elements Is Nothing, Nothing, elements.Select(Function(av) Me.NewValue(ValueLevel.Root, String.Empty, av, String.Empty))))
  End Sub

  ''' <summary>
  ''' Constructor without an instance ID; InstanceID remains Guid.Empty, so Initialize fails until
  ''' it is assigned.
  ''' </summary>
  Sub New(ByVal rootValue As TValue, _
      Optional ByVal caption As String = "", _
      Optional ByVal allowedValues As IEnumerable(Of TValue) = Nothing, _
      Optional ByVal description As String = "", _
      Optional ByVal target As PropertyTarget = PropertyTarget.All,
      Optional ByVal isRequired As Boolean = False)

    Me.Serializer = Function(v As MetaStoreValue(Of TValue))
                      Return JsonConvert.SerializeObject(v.Value)
                    End Function
    Me.Deserializer = Function(d As String) As TValue
                        Return JsonConvert.DeserializeObject(Of TValue)(d)
                      End Function

    Me.ElementToDisplayConverter = Function(v As TValue) As String
                                     Dim type As Type = GetType(TValue)
                                     If type Is GetType(String) Then
                                       Return Convert.ToString(CObj(v))
                                     ElseIf type Is GetType(Object) Then
                                       Return CObj(v).ToString()
                                     ElseIf type Is GetType(Guid) Then
                                       If Me.Value Is Nothing OrElse Guid.Parse(CObj(v).ToString()) = Guid.Empty Then
                                         Return String.Empty
                                       Else
                                         Return Guid.Parse(CObj(v).ToString()).ToString
                                       End If

                                     ElseIf type Is GetType(Byte()) Then
                                       If v Is Nothing Then
                                         Return "<Byte Array> (Empty)"
                                       Else
                                         Return String.Format("<Byte Array> (Length:{0})", CType(CObj(v), Byte()).Length)
                                       End If

                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso type.Namespace.Equals("System") Then
                                       Return Convert.ToString(CObj(v))
                                     Else
                                       Return CObj(v).ToString()
                                     End If
                                   End Function

    Me.DisplayToElementConverter = Function(display As String, c As MetaStoreValue(Of TValue)) As TValue
                                     Dim valType As Type = GetType(TValue)
                                     If valType Is GetType(Object) Then
                                       Throw New InvalidCastException("Cannot convert string to System.Object")
                                     ElseIf valType Is GetType(Guid) Then
                                       If display.ValueOrEmpty = String.Empty Then
                                         Return CTypeDynamic(Of TValue)(Guid.Empty)
                                       Else
                                         Return CTypeDynamic(Of TValue)(Guid.Parse(display))
                                       End If
                                     ElseIf valType Is GetType(String) Then
                                       Return CTypeDynamic(Of TValue)(display)
                                     ElseIf GetType(TValue).GetTypeInfo.IsPrimitive AndAlso valType.Namespace.Equals("System") Then
                                       Return CTypeDynamic(Of TValue)(display)
                                     Else
                                       Throw New InvalidCastException(String.Format("Converting from String to {0} is invalid at the present time.", GetType(TValue).Name))
                                     End If
                                   End Function
    Me.Caption = caption
    Me.Description = description
    Me.PropertyTarget = target
    Me.IsRequired = isRequired

    ' Same wrapping of allowed values as the main constructor, written as a loop.
    If allowedValues IsNot Nothing Then
      Me.AllowedValues = New List(Of MetaStoreValue(Of TValue))
      For Each av As TValue In allowedValues
        Me.AllowedValues.Add(Me.NewValue(ValueLevel.Root, String.Empty, av, String.Empty))
      Next
    End If
    ' The root entry is stored last, after the delegates it may later be displayed or serialized
    ' with are in place.
    Me.SetValue(ValueLevel.Root, String.Empty, rootValue, String.Empty)
  End Sub

  ''' <summary>
  ''' Must run before values are resolved through the tree, since it sets Context, Root and Parent.
  ''' Children are collected in a sorted map first and copied into ChildNodes only after the
  ''' InstanceID check passes.
  ''' </summary>
  Public Overrides Function Initialize(ByVal context As AppRuntimeContext, ByVal root As MetaStoreNode, ByVal parent As MetaStoreNode, Optional removeNonRootValues As Boolean = False) As OperationResult(Of Boolean)
    Try
      With Me
        ' Keys have the form ordinal:name, so ordering follows ordinal first and lexical key
        ' second.
        Dim childNodes As New SortedDictionary(Of String, MetaStoreNode)

        Dim fullLexicalKey As String = String.Empty
        With Me
          ' A node without a key falls back to its runtime type name; OriginalLexicalKey records
          ' the key in force at initialization.
          If String.IsNullOrEmpty(.LexicalKey) Then
            .LexicalKey = Me.GetType.Name
          End If
          .OriginalLexicalKey = .LexicalKey
          .Context = context
          .Root = root
          .Parent = parent

        End With

        ' Public properties whose type passes IsSubclassOfType for MetaStoreNode become child
        ' nodes; other properties are ignored.
        Dim props() As PropertyInfo = Me.GetType.GetTypeInfo.GetProperties
        For Each prop In props
          If prop.PropertyType.IsSubclassOfType(GetType(MetaStoreNode)) Then
            Dim val As MetaStoreNode = CType(prop.GetValue(Me), MetaStoreNode)
            If val Is Nothing Then
              ' A child member left as Nothing is created and written back, which requires its
              ' type to have a public parameterless constructor; otherwise the exception is caught
              ' below and returned as an exception result.
              val = CType(Activator.CreateInstance(prop.PropertyType), MetaStoreNode)
              prop.SetValue(Me, val)
            End If
            If String.IsNullOrEmpty(val.LexicalKey) Then
              ' The member's own name becomes the child's key when the child has none.
              val.LexicalKey = prop.Name
            End If

            val.InitializeMember(prop)
            ' Ordinal 3 with key Port gives 000003:Port; ordinal 0 gives 100000:Port, so children
            ' without an ordinal sort after those with ordinals below 100000.
            fullLexicalKey = String.Format("{0:D6}:{1}", If(val.Ordinal = 0, 100000, val.Ordinal), val.LexicalKey)

            ' SortedDictionary.Add throws on a duplicate key, for example a property and a field
            ' with the same key and ordinal; that ends initialization through the Catch block.
            childNodes.Add(fullLexicalKey, val)

          End If
        Next

        ' Same discovery for public fields, sharing the map with the properties so both are
        ' ordered together.
        Dim fields() As FieldInfo = Me.GetType.GetTypeInfo.GetFields
        For Each field In fields
          If field.FieldType.IsSubclassOfType(GetType(MetaStoreNode)) Then
            Dim val As MetaStoreNode = CType(field.GetValue(Me), MetaStoreNode)
            If val Is Nothing Then
              val = CType(Activator.CreateInstance(field.FieldType), MetaStoreNode)
              field.SetValue(Me, val)
            End If
            If String.IsNullOrEmpty(val.LexicalKey) Then
              val.LexicalKey = field.Name
            End If

            val.InitializeMember(field)
            fullLexicalKey = String.Format("{0:D6}:{1}", If(val.Ordinal = 0, 100000, val.Ordinal), val.LexicalKey)
            childNodes.Add(fullLexicalKey, val)

          End If
        Next

        If String.IsNullOrEmpty(.LexicalKey) Then Return FailResult(Of Boolean)(String.Format("LexicalKey for property with path {0} is missing", .Path))
        ' By now child members have already been created and assigned on this object, even if this
        ' check fails.
        If .InstanceID = Guid.Empty Then Return FailResult(Of Boolean)(String.Format("InstanceID for property with path {0} is missing", .Path))

        ' Moves non-root entries into DeletedValues before the node is marked initialized.
        If removeNonRootValues Then RemoveAllNonRootValues()

        .IsInitialized = True

        ' ChildNodes is rebuilt from scratch on each call, so running Initialize again does not
        ' accumulate children; entries are added in sorted-key order but keyed by LexicalKey
        ' alone.
        If .ChildNodes.Count > 0 Then .ChildNodes.Clear()
        For Each n As MetaStoreNode In childNodes.Values
          .ChildNodes.Add(n.LexicalKey, n)
        Next

        childNodes.Clear()

        ' Child initialization is delegated to InitializeChildNodes, and its result becomes the
        ' result of this call.
        Return MetaStoreNode.InitializeChildNodes(Me, context, root, False)
      End With

    Catch ex As Exception
      ' Any exception is reported as a result instead of propagating.
      Return ExceptionResult(Of Boolean)(ex)
    End Try
  End Function

  ''' <summary>
  ''' Runs the base member setup first, then records the tags declared by TagAttribute on the
  ''' member.
  ''' </summary>
  Public Overrides Function InitializeMember(m As MemberInfo) As OperationResult(Of Boolean)
    Dim result As OperationResult(Of Boolean) = MyBase.InitializeMember(m)
    Dim tagAttributes As IEnumerable(Of TagAttribute)
    If result.Status = ResultStatus.Succeed Then
      tagAttributes = m.GetCustomAttributes(Of TagAttribute)()

      If tagAttributes IsNot Nothing Then
        For Each out As TagAttribute In tagAttributes
          ' Tags are upper-cased before the duplicate check, so pos and POS are stored once as
          ' POS.
          If Not Me.SupportedTagTypes.Contains(out.Tag.ToUpper) Then
            Me.SupportedTagTypes.Add(out.Tag.ToUpper)
          End If
        Next
      End If
      ' The Boolean True is returned as an OperationResult(Of Boolean) through a conversion that
      ' type provides.
      Return True
    Else
      Return result
    End If
  End Function

  ''' <summary>
  ''' All stored entries across every level; GetOrCreateValueAtLevel reuses an entry for the same
  ''' level, specifier and tag, so the setters keep one entry per combination.
  ''' </summary>
  Public Overridable Property Values As New List(Of MetaStoreValue(Of TValue))

  Public Overridable Property PropertyTarget As PropertyTarget = PropertyTarget.All
  Public Overridable Property AllowedValues As List(Of MetaStoreValue(Of TValue))
  Public Overridable Property SupportedTagTypes As New List(Of String)
  Public Overridable Property ValuesLoaded As Boolean = False
  ''' <summary>
  ''' Entries removed by RemoveValue or RemoveAllNonRootValues are kept here instead of being
  ''' discarded.
  ''' </summary>
  Public Overridable Property DeletedValues As New List(Of MetaStoreValue(Of TValue))

  ''' <summary>
  ''' Delegates assigned by every constructor; they can be replaced per instance.
  ''' </summary>
  Public Overridable Property Serializer As ElementSerializer(Of TValue)
  Public Overridable Property Deserializer As ElementDeserializer(Of TValue)
  Public Overridable Property ElementToDisplayConverter As ElementToDisplayConverter(Of TValue)
  Public Overridable Property DisplayToElementConverter As DisplayToElementConverter(Of TValue)
  Public Overridable Property Editor As ValueEditor(Of TValue)

  ''' <summary>
  ''' Delegates editing to the Editor delegate and returns a fail result when none is set.
  ''' </summary>
  Public Function EditValue(ByVal v As MetaStoreValue(Of TValue)) As OperationResult(Of Boolean)
    If Me.Editor IsNot Nothing Then
      Return Me.Editor.Invoke(v)
    Else
      Return FailResult(Of Boolean)("Editor Not Set")
    End If
  End Function

  ''' <summary>
  ''' Builds a detached SpecifiedValue entry; it is not added to Values, and SetValue copies only
  ''' its Kind and Value into the stored entry.
  ''' </summary>
  Public Overridable Function NewValue(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal value As TValue, ByVal tag As String) As MetaStoreValue(Of TValue)
    Return New MetaStoreValue(Of TValue)(Me) With {.Level = level, .LevelSpecifier = levelSpecifier, .Kind = ValueKind.SpecifiedValue, .Value = value, .Tag = tag}
  End Function

  ''' <summary>
  ''' Empty entries are skipped by the context search in ValueAtLevel, so that lookup continues to
  ''' the next level.
  ''' </summary>
  Public Overridable Function NewEmptyValue(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String) As MetaStoreValue(Of TValue)
    Return New MetaStoreValue(Of TValue)(Me) With {.Level = level, .LevelSpecifier = levelSpecifier, .Kind = ValueKind.Empty, .Tag = tag}
  End Function
  Public Overridable Function NewUseDefaultValue(Optional level As ValueLevel = ValueLevel.Root,
                                           Optional levelSpecifier As String = "",
                                           Optional tag As String = "") As MetaStoreValue(Of TValue)
    ' A UseRoot entry makes the context search stop and return the root entry.
    Return New MetaStoreValue(Of TValue)(Me) With {.Level = level, .LevelSpecifier = levelSpecifier, .Kind = ValueKind.UseRoot, .Tag = tag}
  End Function
  Public Overridable Function NewScriptValue(Optional level As ValueLevel = ValueLevel.Root,
                                           Optional levelSpecifier As String = "",
                                           Optional scriptText As String = "",
                                           Optional tag As String = "") As MetaStoreValue(Of TValue)
    ' Only records the script text; nothing in this class evaluates it.
    Return New MetaStoreValue(Of TValue)(Me) With {.Level = level,
                                                   .LevelSpecifier = levelSpecifier,
                                                   .Kind = ValueKind.Script,
                                                   .ScriptText = scriptText,
                                                   .Tag = tag}
  End Function

  Public Sub SetValue(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal value As TValue, Optional ByVal tag As String = "")
    Me.SetValue(NewValue(level, levelSpecifier, value, tag))
  End Sub

  ''' <summary>
  ''' Finds or creates the entry matching the argument's level, specifier and tag, then overwrites
  ''' Kind and Value; other fields of the argument, such as ScriptText or NodeInstanceID, are not
  ''' copied.
  ''' </summary>
  Public Sub SetValue(ByVal value As MetaStoreValue(Of TValue))
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(value.Level, value.LevelSpecifier, value.Tag)
    With targetVal
      .Kind = ValueKind.SpecifiedValue
      .Value = value.Value
    End With
  End Sub

  ''' <summary>
  ''' Keeps the stored element but marks it Empty, so context resolution passes over it.
  ''' </summary>
  Public Sub SetValueAsEmpty(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String)
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.Empty
    End With
  End Sub

  Public Sub SetValueAsUseRoot(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String)
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.UseRoot
    End With
  End Sub

  ''' <summary>
  ''' Marks the entry as a script and stores its text; Tag is rewritten with the lookup tag.
  ''' </summary>
  Public Sub SetValueAsScript(ByVal scriptText As String,
                              ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String)
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.Script
      .ScriptText = scriptText
      .Tag = tag
    End With
  End Sub

  ''' <summary>
  ''' Only updates an entry that already exists with an exact level, specifier and tag match; a
  ''' missing entry is not created and the call does nothing.
  ''' </summary>
  Public Sub SetNodeInstanceID(ByVal level As ValueLevel, ByVal levelspecifier As String, ByVal tag As String, ByVal instanceID As Guid)
    Dim targetVal As MetaStoreValue(Of TValue) = Me.ValueAtLevel(level, levelspecifier, tag, False)
    If targetVal IsNot Nothing Then
      targetVal.NodeInstanceID = instanceID
      targetVal.RetrievedFromStorage = True
    End If

  End Sub

  ''' <summary>
  ''' Stores display text without an element and sets ValueNotLoaded; NodeInstanceID is changed only
  ''' when one is supplied.
  ''' </summary>
  Public Sub SetValueAsNotLoaded(ByVal displayValue As String,
                                 ByVal level As ValueLevel,
                                 ByVal levelSpecifier As String,
                                 ByVal tag As String,
                                 ByVal nodeInstanceID As Guid?,
                                                    ByVal retrievedFromStorage As Boolean)

    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.SpecifiedValue
      .Tag = tag
      .ValueNotLoaded = True
      .DisplayValue = displayValue
      .RetrievedFromStorage = retrievedFromStorage
      If nodeInstanceID.HasValue Then .NodeInstanceID = nodeInstanceID.Value

    End With

  End Sub


  ''' <summary>
  ''' Stores the serialized text and clears ValueNotLoaded. OriginalSerializedValue and OriginalKind
  ''' change only when setOriginalSerializedValue is True.
  ''' </summary>
  Public Sub SetValueFromSerializedString(ByVal serialized As String,
                                          ByVal level As ValueLevel,
                                          ByVal levelSpecifier As String,
                                          ByVal tag As String,
                                          ByVal nodeInstanceID As Guid?,
                                          ByVal retrievedFromStorage As Boolean,
                                          ByVal setOriginalSerializedValue As Boolean)
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.SpecifiedValue
      .SerializedValue = serialized
      If setOriginalSerializedValue Then
        .OriginalSerializedValue = serialized
        .OriginalKind = ValueKind.SpecifiedValue
      End If
      .RetrievedFromStorage = retrievedFromStorage

      .ValueNotLoaded = False
      .Tag = tag
      If nodeInstanceID.HasValue Then .NodeInstanceID = nodeInstanceID.Value

    End With

  End Sub
  ''' <summary>
  ''' Like SetValue but takes a bare element, and defaults to the root level with empty specifier
  ''' and tag.
  ''' </summary>
  Public Sub SetValueFromElement(ByVal elementValue As TValue,
                                 Optional ByVal level As ValueLevel = ValueLevel.Root,
                                 Optional ByVal levelSpecifier As String = "",
                                 Optional ByVal tag As String = "")
    Dim targetVal As MetaStoreValue(Of TValue) = Me.GetOrCreateValueAtLevel(level, levelSpecifier, tag)
    With targetVal
      .Kind = ValueKind.SpecifiedValue
      .Value = elementValue
    End With

  End Sub

  ''' <summary>
  ''' Overridable entry point for replacing the root element.
  ''' </summary>
  Public Overridable Sub SetRootFromElement(ByVal value As TValue)

    Me.SetValue(ValueLevel.Root, String.Empty, value, String.Empty)

  End Sub

  ''' <summary>
  ''' Tags are compared through ValueOrEmpty on both sides. Only matching entries with a non-empty
  ''' NodeInstanceID are recorded as deleted, so an entry never given a node ID is dropped without a
  ''' record.
  ''' </summary>
  Public Sub RemoveValue(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String)
    ' AddRange enumerates the lazy Where at once, which must happen before RemoveAll below empties
    ' the matches from Values.
    Me.DeletedValues.AddRange(Me.Values.Where(Function(x) x.NodeInstanceID <> Guid.Empty AndAlso
                                                          x.Level = level AndAlso
                                                          x.LevelSpecifier = levelSpecifier AndAlso
                                                          x.Tag.ValueOrEmpty = tag.ValueOrEmpty))


    Me.Values.RemoveAll(Function(x) x.Level = level AndAlso x.LevelSpecifier = levelSpecifier AndAlso x.Tag.ValueOrEmpty = tag.ValueOrEmpty)
  End Sub

  ''' <summary>
  ''' Unlike RemoveValue, every removed non-root entry is recorded, with or without a
  ''' NodeInstanceID; AddRange again must run before RemoveAll.
  ''' </summary>
  Public Sub RemoveAllNonRootValues()
    Me.DeletedValues.AddRange(Me.Values.Where(Function(x) x.Level <> ValueLevel.Root))
    Me.Values.RemoveAll(Function(x) x.Level <> ValueLevel.Root)
  End Sub

  ''' <summary>
  ''' Checks for any root-level entry regardless of its kind, specifier or tag.
  ''' </summary>
  Public ReadOnly Property HasAnyRootValue As Boolean
    Get
      Return Me.Values.Any(Function(v) v.Level = ValueLevel.Root)
    End Get
  End Property

  ''' <summary>
  ''' The context-resolved entry; ValueAtLevel already falls back to root, so this is Nothing only
  ''' when no entry resolves.
  ''' </summary>
  Public ReadOnly Property MetaStoreValue As MetaStoreValue(Of TValue)
    Get
      Dim v As MetaStoreValue(Of TValue) = Me.ValueAtLevel(ValueLevel.UseContext, String.Empty, String.Empty, True)
      If v Is Nothing Then Return Nothing Else Return v

    End Get
  End Property


  ''' <summary>
  ''' When nothing resolves, Return Nothing yields the default of TValue, for example 0 for Integer.
  ''' </summary>
  Public ReadOnly Property Value As TValue
    Get
      Dim v As MetaStoreValue(Of TValue) = Me.MetaStoreValue
      If v Is Nothing Then Return Nothing Else Return v.Value

    End Get
  End Property

  ''' <summary>
  ''' Returns an empty string when nothing resolves.
  ''' </summary>
  Public ReadOnly Property DisplayValue As String
    Get
      Dim v As MetaStoreValue(Of TValue) = Me.ValueAtLevel(ValueLevel.UseContext, String.Empty, String.Empty, True)
      If v Is Nothing Then Return String.Empty Else Return v.DisplayValue
    End Get
  End Property

  ''' <summary>
  ''' Joins tag and display text of every entry at the level, sorted by tag: tags A and B with
  ''' displays 1 and 2 give A 1 | B 2, and an empty tag gives just 1 after Trim.
  ''' </summary>
  Public Function DisplayValueAtLevel(ByVal level As ValueLevel, ByVal levelspecifier As String) As String
    Dim sep As String = " | "
    Return String.Join(sep, (From x In Me.AllValuesAtLevel(level, levelspecifier) _
                             Order By x.Tag _
                             Select String.Format("{0} {1}", x.Tag, x.DisplayValue).Trim()))


  End Function

  ''' <summary>
  ''' The lookup uses an exact match with no root fallback; when none exists, a new Empty entry is
  ''' appended to Values and returned, so callers always get an entry stored in Values.
  ''' </summary>
  Public Function GetOrCreateValueAtLevel(ByVal level As ValueLevel,
                                          Optional levelspecifier As String = "",
                                          Optional tag As String = "") As MetaStoreValue(Of TValue)
    Dim v As MetaStoreValue(Of TValue) = Me.ValueAtLevel(level, levelspecifier, tag)
    If v Is Nothing Then
      v = Me.NewEmptyValue(level, levelspecifier, tag)
      Me.Values.Add(v)

    End If
    Return v

  End Function

  ''' <summary>
  ''' Unlike ValueAtLevel, this ignores tags and returns every entry at the first level that has
  ''' any, including Empty and UseRoot entries. The results are lazy Where queries over Values, so
  ''' they reflect Values when enumerated.
  ''' </summary>
  Public Function AllValuesAtLevel(ByVal level As ValueLevel, Optional ByVal levelSpecifier As String = "") As IEnumerable(Of MetaStoreValue(Of TValue))
    If level = ValueLevel.UseContext Then
      If Me.Context Is Nothing Then Throw New NullReferenceException("A context-specific value was requested but the RuntimeContext is not set")
      Dim lvlSpec As String = String.Empty
      ' Higher ordinals are checked first, so an agent-specific entry at 12 wins over one keyed by
      ' the app info at 2.
      For propertyValueResolutionOrdinal As Integer = 12 To 1 Step -1
        Select Case propertyValueResolutionOrdinal
          Case 12
            'this is a agent-specific property
            If Me.Context.AgentID.HasValue Then
              lvlSpec = Me.Context.AgentID.Value.ToString

            Else
              lvlSpec = String.Empty

            End If
          Case 11
            If Me.Context.AppInstance?.SPWorkstationID.HasValue Then
              lvlSpec = Me.Context.AppInstance.SPWorkstationID.Value.ToString

            Else
              lvlSpec = String.Empty

            End If

          Case 4
            If Me.Context.AppInstance IsNot Nothing Then
              lvlSpec = Me.Context.AppInstance.InstanceID.ToString

            Else
              lvlSpec = String.Empty

            End If

          Case 2
            If Me.Context.AppInfo IsNot Nothing Then
              lvlSpec = Me.Context.AppInfo.InstanceID.ToString

            Else
              lvlSpec = String.Empty

            End If
        End Select

        If lvlSpec <> String.Empty Then
          Dim v As IEnumerable(Of MetaStoreValue(Of TValue)) = Me.Values.Where(Function(x) x.Level = propertyValueResolutionOrdinal AndAlso x.LevelSpecifier = lvlSpec)
          ' Count enumerates the filter once here; the caller enumerates it again.
          If v.Count > 0 Then Return v
        End If

      Next

      ' With no context match, all root entries are returned, whatever their specifier or tag.
      Return Me.Values.Where(Function(x) x.Level = ValueLevel.Root)

    Else
      ' Non-context levels match on level and specifier only; tag is not part of this filter.
      Return Me.Values.Where(Function(x) x.Level = level AndAlso x.LevelSpecifier = levelSpecifier)

    End If



  End Function


  ''' <summary>
  ''' For UseContext, tag and useRootOnNoMatch are not consulted and root is always the fallback.
  ''' A context entry that is Not Set passes to the next level, and one that is Use Default to root.
  ''' For other levels, the match is exact on level, specifier and tag.
  ''' </summary>
  Public Function ValueAtLevel(ByVal level As ValueLevel, ByVal levelSpecifier As String, ByVal tag As String, Optional ByVal useRootOnNoMatch As Boolean = False) As MetaStoreValue(Of TValue)

    Dim v As MetaStoreValue(Of TValue) = Nothing

    If level = ValueLevel.UseContext Then
      If Me.Context Is Nothing Then Throw New NullReferenceException("A context-specific value was requested but the RuntimeContext is not set")
      Dim lvlSpec As String = String.Empty
      For propertyValueResolutionOrdinal As Integer = 12 To 1 Step -1
        Select Case propertyValueResolutionOrdinal
          Case 12
            'this is a agent-specific property
            If Me.Context.AgentID.HasValue Then
              lvlSpec = Me.Context.AgentID.Value.ToString

            Else
              lvlSpec = String.Empty

            End If
          Case 11
            If Me.Context.AppInstance?.SPWorkstationID.HasValue Then
              lvlSpec = Me.Context.AppInstance.SPWorkstationID.Value.ToString
            Else
              lvlSpec = String.Empty
            End If

          Case 4
            If Me.Context.AppInstance IsNot Nothing Then
              lvlSpec = Me.Context.AppInstance.InstanceID.ToString
            Else
              lvlSpec = String.Empty
            End If

          Case 2
            If Me.Context.AppInfo IsNot Nothing Then
              lvlSpec = Me.Context.AppInfo.InstanceID.ToString
            Else
              lvlSpec = String.Empty
            End If
        End Select

        If lvlSpec <> String.Empty Then
          ' The Kind filter skips Empty entries, so an Empty entry at a level does not stop the
          ' search.
          v = Me.Values.FirstOrDefault(Function(x) x.Level = propertyValueResolutionOrdinal AndAlso x.LevelSpecifier = lvlSpec AndAlso x.Kind <> ValueKind.Empty)
          If v IsNot Nothing AndAlso v.Kind <> ValueKind.UseRoot Then Return v
          If v IsNot Nothing Then Exit For
        End If

      Next

      ' Returns the first root entry in list order, whatever its tag.
      Return Me.Values.FirstOrDefault(Function(x) x.Level = ValueLevel.Root)
    Else
      ' Visual Basic string equality treats Nothing and an empty string alike, so a tag of Nothing
      ' matches an entry tagged with empty text.
      v = Me.Values.FirstOrDefault(Function(x) x.Level = level AndAlso x.LevelSpecifier = levelSpecifier AndAlso x.Tag = tag)
      If v IsNot Nothing Then
        Return v
      Else
        If useRootOnNoMatch Then
          Return Me.Values.FirstOrDefault(Function(x) x.Level = ValueLevel.Root)
        Else
          Return Nothing
        End If

      End If
    End If

  End Function

  ''' <summary>
  ''' Lets a property be used where a TValue is expected; it resolves through the context and yields
  ''' the default of TValue when nothing resolves.
  ''' </summary>
  Public Overloads Shared Widening Operator CType(ByVal value As MetaStoreProperty(Of TValue)) As TValue
    Dim v As MetaStoreValue(Of TValue) = value.ValueAtLevel(ValueLevel.UseContext, String.Empty, String.Empty, True)
    If v Is Nothing Then
      Return Nothing
    Else
      Return v.Value
    End If
  End Operator

  ''' <summary>
  ''' Compares against the context-resolved element; a Nothing property is never equal, even when
  ''' value is Nothing.
  ''' </summary>
  Public Overloads Shared Operator =(ByVal value As TValue, ByVal prop As MetaStoreProperty(Of TValue)) As Boolean
    If prop Is Nothing Then
      Return False
    Else
      Dim v As MetaStoreValue(Of TValue) = prop.ValueAtLevel(ValueLevel.UseContext, String.Empty, String.Empty, True)
      If v Is Nothing Then
        Return value Is Nothing
      Else
        If v.Value Is Nothing Then Return value Is Nothing
        ' Uses the element's own Equals, so for a reference type equality follows that type's
        ' Equals.
        Return v.Value.Equals(value)
      End If

    End If
  End Operator

  ''' <summary>
  ''' Defined as the negation of the matching = operator, so both always agree.
  ''' </summary>
  Public Overloads Shared Operator <>(ByVal value As TValue, ByVal prop As MetaStoreProperty(Of TValue)) As Boolean
    Return Not value = prop
  End Operator

  ''' <summary>
  ''' Mirrors the other = overload with its operands swapped.
  ''' </summary>
  Public Overloads Shared Operator =(ByVal prop As MetaStoreProperty(Of TValue), ByVal value As TValue) As Boolean
    Return value = prop

  End Operator

  Public Overloads Shared Operator <>(ByVal prop As MetaStoreProperty(Of TValue), ByVal value As TValue) As Boolean
    Return Not prop = value
  End Operator


  ''' <summary>
  ''' Compares the context-resolved Value, so it needs Context like the operators.
  ''' </summary>
  Public Overloads Function Equals(other As TValue) As Boolean
    If Me.Value Is Nothing Then Return other Is Nothing
    Return Me.Value.Equals(other)
  End Function


  ''' <summary>
  ''' Compares the resolved element with other, not property with property: prop.Equals(5) is True
  ''' when the resolved element is the Integer 5.
  ''' </summary>
  Public Overrides Function Equals(other As Object) As Boolean

    If Me.Value Is Nothing Then Return other Is Nothing
    If other Is Nothing Then Return False
    Return Me.Value.Equals(other)

  End Function


End Class
