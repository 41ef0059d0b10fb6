''' <summary>
''' Describes where something is hosted: a default placement, every host, or explicit lists of
''' host-group and host IDs. Each method looks those IDs up in a Topology's Hosts and HostGroups,
''' checking UseDefault before IsHostedByAllHosts before the lists; the methods summarise the
''' assignment as text, expand it into concrete hosts, or copy it.
''' </summary>
Public Class HostAssignment : Inherits CrossAppDomainObject

	Public Sub New()
		Me.HostGroups = New List(Of GuidAndProperties)
		Me.Hosts = New List(Of GuidAndProperties)
	End Sub

	Public Property UseDefault As Boolean
	Public Property IsHostedByAllHosts As Boolean
	Public Property HostGroups As List(Of GuidAndProperties)
	Public Property Hosts As List(Of GuidAndProperties)


	''' <summary>
	''' A lone group or lone host is shown by its topology name, falling back to counts when the ID
	''' is unknown; two groups and one host give "2g 1h", and empty lists give "(NONE)".
	''' </summary>
	Public Function AsDisplaySummary(t As Topology) As String
		If UseDefault Then
			Return "<Use Default>"
		ElseIf IsHostedByAllHosts Then
			Return "<All Hosts>"
		ElseIf HostGroups.Count = 1 AndAlso Hosts.Count = 0 Then
			Dim grp = t.HostGroups.Values.FirstOrDefault(Function(v) v.ID = HostGroups.First.ID)
			Return If(grp?.Name, $"{HostGroups.Count}g {Hosts.Count}h")
		ElseIf Hosts.Count = 1 AndAlso HostGroups.Count = 0 Then
			Dim host = t.Hosts.Values.FirstOrDefault(Function(v) v.ID = Hosts.First.ID)
			Return If(host?.Name, $"{HostGroups.Count}g {Hosts.Count}h")
		ElseIf Hosts.Count = 0 And HostGroups.Count = 0 Then
			Return "(NONE)"
		Else
			Return $"{HostGroups.Count}g {Hosts.Count}h"
		End If
	End Function

	''' <summary>
	''' Host names come first, then bracketed group names, comma-joined, e.g. "web1,web2,[Front]";
	''' unknown IDs are skipped, so the result can be empty.
	''' </summary>
	Public Function AsChangeTreeSummary(t As Topology) As String
		Dim firsty As Boolean = False
		Dim sb As New Text.StringBuilder
		If UseDefault Then
			sb.Append("<Use Default>")
		ElseIf IsHostedByAllHosts Then
			sb.Append("<All Hosts>")
		Else
			For Each hg In Me.Hosts
				Dim host As HostInfo = t.Hosts.Values.FirstOrDefault(Function(v) v.ID = hg.ID)
				If host IsNot Nothing Then
					If Not firsty Then
						firsty = True
					Else
						sb.Append(",")
					End If
					sb.Append(host.Name)
				End If
			Next
			For Each hg In Me.HostGroups
				Dim hgInfo As HostGroupInfo = t.HostGroups.Values.FirstOrDefault(Function(v) v.ID = hg.ID)
				If hgInfo IsNot Nothing Then
					If Not firsty Then
						firsty = True
					Else
						sb.Append(",")
					End If
					sb.Append($"[{hgInfo.Name}]")
				End If
			Next
		End If
		Return sb.ToString
	End Function


	''' <summary>
	''' Direct hosts are added before group members, keyed by host ID; IDs absent from the topology
	''' are dropped.
	''' </summary>
	Public Function ResolveAllHosts(t As Topology) As Dictionary(Of Guid, HostInfo)
		Dim result As New Dictionary(Of Guid, HostInfo)
		Dim target As HostInfo = Nothing
		If Me.Hosts IsNot Nothing Then
			For Each h In Me.Hosts
				target = t.Hosts.Values.FirstOrDefault(Function(z) z.ID = h.ID)
				If target IsNot Nothing Then
					' Nothing checks for repeats here, so an ID listed twice in Hosts makes
					' Dictionary.Add throw.
					result.Add(h.ID, target)
				End If
			Next
		End If
		If Me.HostGroups IsNot Nothing Then
			Dim hg As HostGroupInfo = Nothing
			For Each hga In Me.HostGroups
				hg = t.HostGroups.Values.FirstOrDefault(Function(z) z.ID = hga.ID)
				If hg IsNot Nothing Then
					For Each h In hg.HostIDs
						target = t.Hosts.Values.FirstOrDefault(Function(z) z.ID = h)
						' A host already added directly or through an earlier group is skipped, so
						' each host appears once.
						If target IsNot Nothing AndAlso
							Not result.ContainsKey(h) Then
							result.Add(h, target)
						End If
					Next
				End If

			Next
		End If
		Return result
	End Function

	Public Function Clone() As HostAssignment
		' The clone gets its own HostGroups and Hosts lists, though the list items are shared.
		Return New HostAssignment With {
			.UseDefault = Me.UseDefault,
			.IsHostedByAllHosts = Me.IsHostedByAllHosts,
			.HostGroups = If(Me.HostGroups Is Nothing, Nothing, New List(Of GuidAndProperties)(Me.HostGroups)),
			.Hosts = If(Me.Hosts Is Nothing, Nothing, New List(Of GuidAndProperties)(Me.Hosts))
		}
	End Function

End Class
