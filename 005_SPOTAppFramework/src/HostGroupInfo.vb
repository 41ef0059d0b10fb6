''' <summary>
''' Names a set of host groups or hosts by ID, with free-form properties, and reports how it differs
''' from an earlier version of itself. AddToChangeTree hands ChangeTree.Compare the properties and a
''' member summary built by AsMemberSummary, which resolves each ID against the topology.
''' </summary>
Public Class HostGroupInfo : Inherits CrossAppDomainObject : Implements IChangeTreeGenerator(Of SPOT.AppFramework.Topology, HostGroupInfo)
	Public Sub New()
		Me.HostIDs = New List(Of Guid)
		Me.Properties = New SortedDictionary(Of String, String)
	End Sub

	Public Property ID As Guid
	Public Property Name As String
	Public Property HostIDs As List(Of Guid)
	Public Property Properties As SortedDictionary(Of String, String)


	''' <summary>
	''' Both selectors ignore their topology argument or pass it on, reading the value from
	''' whichever HostGroupInfo they receive.
	''' </summary>
	Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As SPOT.AppFramework.ChangeTree, previous As HostGroupInfo) Implements IChangeTreeGenerator(Of Topology, HostGroupInfo).AddToChangeTree
		root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties, False)
		root.Compare(currentTopology, previousTopology, "Members", Me, previous, Function(t, x) x.AsMemberSummary(t), False)
	End Sub

	''' <summary>
	''' Each ID is tried as a host group first, shown as "[Name]", then as a host, shown by name;
	''' IDs matching neither are skipped, and "(none)" is returned when nothing matched.
	''' </summary>
	Public Function AsMemberSummary(topology As Topology) As String
		Dim populated As Boolean = False
		Dim hasGroups As Boolean = False
		Dim sb As New Text.StringBuilder
		For Each entId In Me.HostIDs
			hasGroups = False
			For Each hg In topology.HostGroups.Values
				If entId = hg.ID Then
					If Not populated Then
						populated = True
					Else
						sb.Append(",")
					End If
					sb.Append($"[{hg.Name}]")
					hasGroups = True
					Exit For
				End If
			Next
			' Only IDs that did not match a group are looked up among hosts.
			If Not hasGroups Then
				For Each h In topology.Hosts.Values
					If entId = h.ID Then
						If Not populated Then
							populated = True
						Else
							sb.Append(", ")
						End If
						sb.Append(h.Name)
						Exit For
					End If
				Next
			End If
		Next
		Return If(populated, sb.ToString, "(none)")
	End Function
End Class
