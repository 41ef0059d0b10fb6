Imports System.Runtime.Serialization

''' <summary>
''' The app method a job action runs: its name and its parameters with their values.
''' </summary>
Public Class AppMethodInfo
  Inherits CrossAppDomainObject
  Implements IChangeTreeGenerator(Of Topology, AppMethodInfo)

#Region " Properties "

  <DataMember(Name:="N")> Public Property [Name] As String
  <DataMember(Name:="D")> Public Property [DisplayName] As String
  <DataMember(Name:="P")> Public Property Parameters As New List(Of AppMethodParameterInfo)

  ''' <summary>
  ''' Example: DisplayName "Purge" with the parameter "Days As Integer" gives
  ''' "Purge(Days As Integer)". Without a DisplayName the Name is shown.
  ''' </summary>
  <IgnoreDataMember()> Public ReadOnly Property DisplayString As String
    Get
      Return String.Format("{0}({1})", If(Me.DisplayName.IsNotEmpty, Me.DisplayName, Me.Name.ValueOrEmpty),
                           If(Me.Parameters Is Nothing, String.Empty, String.Join(", ", Me.Parameters.Select(Function(p) p.FullDisplayName))))
    End Get
  End Property

#End Region

#Region " Change Tree "

  Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppMethodInfo) Implements IChangeTreeGenerator(Of Topology, AppMethodInfo).AddToChangeTree
    root.Compare(currentTopology, previousTopology, "Name", Me, previous, Function(t, x) x.Name.ValueOrEmpty, False)
    root.Compare(currentTopology, previousTopology, "Display Name", Me, previous, Function(t, x) x.DisplayName.ValueOrEmpty, False)
    ' Parameters are keyed by name, so a renamed parameter shows as one removed and one added.
    root.Compare(Of Topology, AppMethodInfo, AppMethodParameterInfo)(currentTopology, previousTopology, "Parameters", Me, previous,
                 Function(t, x)
                   Dim result As New SortedDictionary(Of String, AppMethodParameterInfo)
                   If x.Parameters IsNot Nothing Then
                     For Each p In x.Parameters
                       result(p.Name.ValueOrEmpty) = p
                     Next
                   End If
                   Return result
                 End Function, False)
  End Sub

#End Region

End Class
