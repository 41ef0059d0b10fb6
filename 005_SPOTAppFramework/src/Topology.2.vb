''' <summary>
''' Holds one deployment topology: scalar settings plus string-keyed sorted collections of hosts,
''' host groups, deployment groups, apps, jobs, package sources and free-form properties.
''' GenerateChangeTree resets ChangeTree to a fresh root node, then hands it to AddToChangeTree.
''' AddToChangeTree compares each setting and collection with a previous topology through
''' ChangeTree.Compare. It then attaches warnings that test this instance's own values. AppByID and
''' DeploymentGroupByID look up entries by InstanceID, not by dictionary key.
''' </summary>
Public Class Topology
    Inherits CrossAppDomainObject
    Implements IChangeTreeGenerator(Of Topology, Topology)

    ' Class design
    '
    '  The notion of either an object or an object collection is implied.  Instance members are a singleton.
    ' Instance members = {Revision, PublishedDate, EffectiveDate, Publisher, ChangeTree}
    ' Collection members = {HostGroups, Hosts, PackageSource, Apps, Jobs}


    Public Property Revision As Int32

    ''' <summary>
    ''' Revision, PublishedDate and EffectiveDate are not among the values compared in
    ''' AddToChangeTree, so changing them alone adds nothing to the change tree.
    ''' </summary>
    Public Property PublishedDate As Nullable(Of DateTime)

    Public Property EffectiveDate As Nullable(Of DateTime)

    Public Property Publisher As String

    ''' <summary>
    ''' Replaced wholesale on every GenerateChangeTree call, so any tree assigned here beforehand is
    ''' lost.
    ''' </summary>
    Public Property ChangeTree As ChangeTree

    ''' <summary>
    ''' Comments is not passed to Compare in AddToChangeTree.
    ''' </summary>
    Public Property Comments As String

    ' MulticastAddress
    Public Property MulticastAddress As String

    ' MonitorOnlyUserID
    Public Property MonitorOnlyPassword As String

    ' LoadBalancerURL
    Public Property LoadBalancerURL As String

    ' DistributionRootFolder
    Public Property DistributionRootFolder As String

    ' SMTPServer
    Public Property SMTPServer As String

    ' SMTPPort
    Public Property SMTPPort As Int32

    ' SMTPUserID
    Public Property SMTPUser As String

    ' SMTPPswd
    Public Property SMTPPassword As String

    ' SMTPSenderAddress
    Public Property SMTPSender As String

    ' SMTPUseSSL
    Public Property SMTPUseSSL As Boolean = False

    ' AlertAddress
    Public Property AlertEMailAddress As String

    ' Heartbeat in seconds
    Public Property HeartbeatInSeconds As Int32 = 30

    ' Deployment groups
    Public Property DeploymentGroups As New SortedDictionary(Of String, DeploymentGroupInfo)

    ' Hosts
    Public Property Hosts As New SortedDictionary(Of String, HostInfo)

    ' HostGroups
    Public Property HostGroups As New SortedDictionary(Of String, HostGroupInfo)

    ' Apps
    Public Property Apps As New SortedDictionary(Of String, AppInfo)

    ' Jobs
    Public Property Jobs As New SortedDictionary(Of String, JobInfo)

    ' Package Sources
    Public Property PackageSources As New SortedDictionary(Of String, PackageSourceInfo)

    ' Properties
    Public Property Properties As New SortedDictionary(Of String, String)

    ' The connectionstring to the ESM Universe database
    Public Property ESMUniverseDatabase As New SQLConnectionInfo

    ''' <summary>
    ''' Each Compare call receives a label, both topologies, this instance and the previous one, a
    ''' selector that reads the value, and a Boolean flag. GenerateChangeTree passes the same
    ''' previous topology as both previousTopology and previous.
    ''' </summary>
    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As Topology) Implements IChangeTreeGenerator(Of Topology, Topology).AddToChangeTree
        ' Add properties to the tree
        '   Values to ignore are ChangeTree and Publisher. Both will be automatically handled during the publish process.

        root.Compare(currentTopology, previousTopology, "MulticastAddress", Me, previous, Function(t, x) x.MulticastAddress, False)
        ' Only the two password comparisons pass True as the final argument; every other
        ' comparison passes False.
        root.Compare(currentTopology, previousTopology, "MonitorOnlyPassword", Me, previous, Function(t, x) x.MonitorOnlyPassword, True)
        root.Compare(currentTopology, previousTopology, "LoadBalancerURL", Me, previous, Function(t, x) x.LoadBalancerURL, False)
        root.Compare(currentTopology, previousTopology, "SMTPServer", Me, previous, Function(t, x) x.SMTPServer, False)
        ' The port goes to Compare as an Int32, while HeartbeatInSeconds below is converted to a
        ' string first.
        root.Compare(currentTopology, previousTopology, "SMTPPort", Me, previous, Function(t, x) x.SMTPPort, False)
        root.Compare(currentTopology, previousTopology, "SMTPUser", Me, previous, Function(t, x) x.SMTPUser, False)
        root.Compare(currentTopology, previousTopology, "SMTPPassword", Me, previous, Function(t, x) x.SMTPPassword, True)
        root.Compare(currentTopology, previousTopology, "SMTPSender", Me, previous, Function(t, x) x.SMTPSender, False)
        root.Compare(currentTopology, previousTopology, "SMTPUseSSL", Me, previous, Function(t, x) x.SMTPUseSSL, False)
        root.Compare(currentTopology, previousTopology, "AlertEMailAddress", Me, previous, Function(t, x) x.AlertEMailAddress, False)
        ' CStr turns the heartbeat into text, so the default of 30 is compared as "30".
        root.Compare(currentTopology, previousTopology, "HeartbeatInSeconds", Me, previous, Function(t, x) CStr(x.HeartbeatInSeconds), False)
        ' Reads the value through SecureConnectionString, not through the raw connection settings.
        root.Compare(currentTopology, previousTopology, "ESMUniverse DB", Me, previous, Function(t, x) x.ESMUniverseDatabase.SecureConnectionString, False)
        ' DistributionRootFolder is compared after the database entry even though it is declared
        ' earlier, so any order in the output follows these calls, not the declarations.
        root.Compare(currentTopology, previousTopology, "DistributionRootFolder", Me, previous, Function(t, x) x.DistributionRootFolder, False)

        ' Properties
        root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties, False)

        ' Apps
        root.Compare(currentTopology, previousTopology, "Apps", Me, previous, Function(t, x) x.Apps, False)

        ' Deployment Groups
        root.Compare(currentTopology, previousTopology, "Deployment Groups", Me, previous, Function(t, x) x.DeploymentGroups, False)

        ' Hosts
        root.Compare(currentTopology, previousTopology, "Hosts", Me, previous, Function(t, x) x.Hosts, False)

        ' Host Groups
        root.Compare(currentTopology, previousTopology, "Host Groups", Me, previous, Function(t, x) x.HostGroups, False)

        ' Package Sources
        root.Compare(currentTopology, previousTopology, "Package Sources", Me, previous, Function(t, x) x.PackageSources, False)

        ' Jobs
        root.Compare(currentTopology, previousTopology, "Jobs", Me, previous, Function(t, x) x.Jobs, False)

        ' Warnings

        ' SMTPAddress
        root.IncludeWarning("Alert SMTP Server Missing", "The alert SMTP server is missing. Alerts will not be sent.", Function() SMTPServer.ValueOrEmpty() = String.Empty)

        ' AlertAddress
        root.IncludeWarning("Alert Email Missing", "The alert email address is missing. Alerts will not be sent.", Function() AlertEMailAddress.ValueOrEmpty() = String.Empty)

        ' Hosts
        root.IncludeWarning("No hosts defined", "No hosts are defined. No app components can be hosted.", Function() Hosts Is Nothing OrElse Hosts.Count = 0)

        ' The Count > 0 test leaves an empty or missing host list to the previous warning, so only
        ' one of the two host warnings fires. Example: two hosts, both Disabled, makes Any(Not
        ' Disabled) False, so this warning is raised.
        root.IncludeWarning("All hosts are disabled", "Hosts are defined but they are all disabled. No app components can be hosted.", Function() (Hosts IsNot Nothing AndAlso Hosts.Count > 0) AndAlso Not Hosts.Any(Function(z) Not z.Value.Disabled))
    End Sub


    ''' <summary>
    ''' Scans every app, because Apps is keyed by string, not by Guid.
    ''' </summary>
    Public Function AppByID(id As Guid) As AppInfo
        ' SingleOrDefault returns Nothing when no app matches and throws InvalidOperationException
        ' if two apps share the InstanceID.
        Return (From a In Apps.Values
                Where a.InstanceID = id
               ).SingleOrDefault
    End Function

    ''' <summary>
    ''' Works like AppByID over DeploymentGroups: a linear scan returning Nothing on no match.
    ''' </summary>
    Public Function DeploymentGroupByID(id As Guid) As DeploymentGroupInfo
        ' Two deployment groups with the same InstanceID make SingleOrDefault throw.
        Return (From d In DeploymentGroups.Values
                Where d.InstanceID = id
               ).SingleOrDefault
    End Function

    ''' <summary>
    ''' Any earlier tree is discarded; the new root is a "Topology" container marked NoChange before
    ''' any comparisons are added.
    ''' </summary>
    Public Sub GenerateChangeTree(previousTopology As Topology)
        ' Generates the change tree of the current topology compared with the previous topology

        ChangeTree = New ChangeTree("Topology", ChangeTreeNodeType.Container, ChangeTreeChangeType.NoChange)

        ' Copied to a local because AddToChangeTree takes root ByRef and may replace the node it
        ' receives.
        Dim ct = ChangeTree

        ' Passes Me as the current topology, so the Compare selectors and the warning lambdas both
        ' read this instance's values.
        AddToChangeTree(Me, previousTopology, ct, previousTopology)

        ' Writes back the local so that a root replaced by AddToChangeTree becomes the stored
        ' ChangeTree.
        ChangeTree = ct
    End Sub
End Class
