' Describes one app method parameter in a serializable form and records how it differs from an
' earlier description of the same parameter. Name, type, optionality and three shapes of preset
' values are data members. AddToChangeTree turns each of these into a comparable value and passes
' it, along with the current and previous topologies, to the change tree's Compare.
Imports System.Runtime.Serialization

Public Class AppMethodParameterInfo
  Inherits CrossAppDomainObject
  Implements IChangeTreeGenerator(Of Topology, AppMethodParameterInfo)

#Region " Properties "

  ''' <summary>
  ''' The one- and two-letter DataMember names are the keys used in the serialized form, so changing
  ''' one changes that form.
  ''' </summary>
  <DataMember(Name:="N")> Public Property [Name] As String
  <DataMember(Name:="D")> Public Property [DisplayName] As String
  <DataMember(Name:="T")> Public Property ParameterType As String
  <DataMember(Name:="G")> Public Property GeneralType As AppParameterGeneralType
  <DataMember(Name:="O")> Public Property [IsOptional] As Boolean = False

  <DataMember(Name:="DV")> Public Property [DictionaryValues] As SortedDictionary(Of String, List(Of MetaStorePersistedValue))
  <DataMember(Name:="LV")> Public Property ListValues As List(Of List(Of MetaStorePersistedValue))
  <DataMember(Name:="V")> Public Property [Values] As List(Of MetaStorePersistedValue)

  ''' <summary>
  ''' This property is computed, so serialization skips it. For example, DisplayName Count with type
  ''' Int32 and IsOptional True gives "Count As Int32 (Optional)".
  ''' </summary>
  <IgnoreDataMember()> Public ReadOnly Property FullDisplayName As String
    Get
      Return String.Format("{0} As {1}{2}", Me.DisplayName, Me.ParameterType.ValueOrEmpty, If(Me.IsOptional, " (Optional)", String.Empty))
    End Get
  End Property

#End Region

#Region " Change Tree "

  ''' <summary>
  ''' Each Compare call gets a label and a projection that is applied to both this object and
  ''' previous. The projection's topology argument is what AllValuesAsString uses to render stored
  ''' values as text.
  ''' </summary>
  Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppMethodParameterInfo) Implements IChangeTreeGenerator(Of Topology, AppMethodParameterInfo).AddToChangeTree
    root.Compare(currentTopology, previousTopology, "Name", Me, previous, Function(t, x) (x.Name), False)
    root.Compare(currentTopology, previousTopology, "Display Name", Me, previous, Function(t, x) (x.DisplayName), False)
    root.Compare(currentTopology, previousTopology, "Type", Me, previous, Function(t, x) (x.ParameterType.ValueOrEmpty), False)
    root.Compare(currentTopology, previousTopology, "Optional", Me, previous, Function(t, x) (x.IsOptional), False)
    root.Compare(currentTopology, previousTopology, "Values", Me, previous, Function(t, x) (x.Values.AllValuesAsString(t).DisplayString), False)
    root.Compare(currentTopology, previousTopology, "List Values",
                 Me, previous,
                 Function(t, x)
                   ' Keys are 1-based positions written as text and sorted as strings, so with
                   ' eleven lists Item 10 and Item 11 sort before Item 2.
                   Dim result As New SortedDictionary(Of String, String)
                   Dim index As Integer = 0
                   If x.ListValues IsNot Nothing Then
                     For Each lst In x.ListValues
                       index += 1
                       result.Add($"Item {index}", lst.AllValuesAsString(t).DisplayString)
                     Next
                   End If
                   Return result
                 End Function, False)
    root.Compare(currentTopology, previousTopology, "Dictionary Values",
                 Me, previous,
                 Function(t, x)
                   Dim result As New SortedDictionary(Of String, String)
                   If x.DictionaryValues IsNot Nothing Then
                     For Each lst In x.DictionaryValues
                       ' The keys come from a dictionary and are already unique, so this Add
                       ' cannot hit a duplicate key.
                       result.Add(lst.Key, lst.Value.AllValuesAsString(t).DisplayString)
                     Next
                   End If
                   Return result
                 End Function, False)
  End Sub

#End Region

End Class
