''' <summary>
''' Holds a package source's feed and publish URLs, publish key and disabled flag, keyed by ID.
''' AddToChangeTree hands these four fields to ChangeTree.Compare.
''' </summary>
Public Class PackageSourceInfo : Inherits CrossAppDomainObject : Implements IChangeTreeGenerator(Of SPOT.AppFramework.Topology, PackageSourceInfo)
	Public Sub New()

	End Sub

	Public Property ID As Guid
	Public Property Name As String
	Public Property FeedURL As String
	Public Property PublishURL As String
	Public Property PublishKey As String
	Public Property Disabled As Boolean = False

	''' <summary>
	''' ID and Name are not passed to Compare; each selector reads one field from the object it is
	''' given.
	''' </summary>
	Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As SPOT.AppFramework.ChangeTree, previous As PackageSourceInfo) Implements IChangeTreeGenerator(Of Topology, PackageSourceInfo).AddToChangeTree
		root.Compare(currentTopology, previousTopology, "FeedURL", Me, previous, Function(t, x) x.FeedURL, False)
		root.Compare(currentTopology, previousTopology, "PublishURL", Me, previous, Function(t, x) x.PublishURL, False)
		root.Compare(currentTopology, previousTopology, "PublishKey", Me, previous, Function(t, x) x.PublishKey, False)
		root.Compare(currentTopology, previousTopology, "Disabled", Me, previous, Function(t, x) x.Disabled, False)
	End Sub

End Class
