''' <summary>
''' Holds one host's identity, network settings (machine name, listener and publish ports, HTTP
''' endpoint), root folder, disabled flag and free-form properties. AddToChangeTree hands each of
''' these fields, except ID and Name, to ChangeTree.Compare under its own label, along with the
''' current and previous topologies and both HostInfo objects.
''' </summary>
Public Class HostInfo : Inherits CrossAppDomainObject : Implements IChangeTreeGenerator(Of SPOT.AppFramework.Topology, HostInfo)
	Public Sub New()

	End Sub

	Public Property ID As Guid
	Public Property Name As String
	Public Property Abbreviation As String
	Public Property MachineName As String
	Public Property ListenerPort As Integer
	Public Property PublishPort As Integer
	Public Property HTTPEndpoint As String
	Public Property RootFolder As String
	Public Property Disabled As Boolean = False
	''' <summary>
	''' Starts as an empty sorted dictionary, so a new host has no properties rather than Nothing.
	''' </summary>
	Public Property Properties As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)

	''' <summary>
	''' Each selector reads one field from the HostInfo passed to it and ignores the topology
	''' argument, so the same lambda serves both current and previous objects.
	''' </summary>
	Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As SPOT.AppFramework.ChangeTree, previous As HostInfo) Implements IChangeTreeGenerator(Of Topology, HostInfo).AddToChangeTree
		root.Compare(currentTopology, previousTopology, "Abbreviation", Me, previous, Function(t, x) x.Abbreviation, False)
		root.Compare(currentTopology, previousTopology, "MachineName", Me, previous, Function(t, x) x.MachineName, False)
		root.Compare(currentTopology, previousTopology, "ListenerPort", Me, previous, Function(t, x) x.ListenerPort, False)
		root.Compare(currentTopology, previousTopology, "PublishPort", Me, previous, Function(t, x) x.PublishPort, False)
		root.Compare(currentTopology, previousTopology, "HTTPEndpoint", Me, previous, Function(t, x) x.HTTPEndpoint, False)
		root.Compare(currentTopology, previousTopology, "RootFolder", Me, previous, Function(t, x) x.RootFolder, False)
		root.Compare(currentTopology, previousTopology, "Disabled", Me, previous, Function(t, x) x.Disabled, False)
		root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties, False)

	End Sub
End Class
