' AppInfo describes one app in a topology and reports how it differs from the same app in an
' earlier topology. AddToChangeTree sends each tracked property through ChangeTree.Compare, using
' a label and a selector that receives a topology and an AppInfo. Enum and flag values are turned
' into readable text, and dictionaries are re-keyed into sorted, name-based maps so that both
' snapshots produce comparable output. Afterwards, two IncludeError calls flag folder-distributed
' apps whose topology root folder is empty or does not exist on disk.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The class is its own change-tree generator, so Topology and AppInfo in the interface are the
''' snapshot type and the item type that AddToChangeTree compares.
''' </summary>
Public Class AppInfo
    Inherits CrossAppDomainObject
    Implements IChangeTreeGenerator(Of Topology, AppInfo)

#Region " Constructors "
    ''' <summary>
    ''' The constructor does nothing, so an instance gets its defaults only from the property
    ''' initializers; every collection starts as an empty dictionary rather than Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region " Properties "
    Public Property InstanceID() As Guid
    Public Property Name() As String
    Public Property LexicalKey() As String
    Public Property NuGetPackageID() As String
    Public Property DistributionSource() As AppDistributionSource
    Public Property Description() As String
    ''' <summary>
    ''' Without an explicit value, a new app is instanced per deployment group, supports only the
    ''' NoContext isolation level and keeps its settings in the topology file.
    ''' </summary>
    Public Property InstancingMode() As AppInstancingMode = AppInstancingMode.DeploymentGroup
    ''' <summary>
    ''' This is a flags value: AddToChangeTree tests each level with HasFlag, so several levels can
    ''' be combined in one value.
    ''' </summary>
    Public Property SupportedIsolationLevels() As AppIsolationLevel = AppIsolationLevel.NoContext
    Public Property SettingsStorage() As AppSettingsStorage = AppSettingsStorage.TopologyFile
    Public Property ImageCacheKey() As String
    Public Property Disabled() As Boolean
    ''' <summary>
    ''' SortedDictionary keeps components ordered by key, which keeps the comparison output in a
    ''' stable order between snapshots.
    ''' </summary>
    Public Property Components() As SortedDictionary(Of String, AppComponentInfo) = New SortedDictionary(Of String, AppComponentInfo)
    Public Property Versions() As SortedDictionary(Of String, AppVersionInfo) = New SortedDictionary(Of String, AppVersionInfo)
    ''' <summary>
    ''' The key is a deployment group's InstanceID and the value is a version string; the change
    ''' tree shows these under the group's Name, not the Guid.
    ''' </summary>
    Public Property DeploymentGroupDefaultVersions() As SortedDictionary(Of Guid, String) = New SortedDictionary(Of Guid, String)
    ''' <summary>
    ''' This version is reported under the key "SYS", and only when it is neither Nothing nor empty.
    ''' </summary>
    Public Property SysBasedDeploymentDefaultVersion() As String
    ''' <summary>
    ''' Unlike the other collections this is an unsorted Dictionary keyed by Guid, so
    ''' AddToChangeTree re-keys it by each instance's Key before comparing.
    ''' </summary>
    Public Property Instances() As Dictionary(Of Guid, AppInstanceInfo) = New Dictionary(Of Guid, AppInstanceInfo)
#End Region

#Region " Methods "
    ''' <summary>
    ''' Each Compare call passes the current and previous topologies, a display label, this app and
    ''' the previous app, and a selector (t, x); most selectors ignore t, and only the
    ''' version-assignment selector reads it to look up deployment groups.
    ''' </summary>
    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppInfo) Implements IChangeTreeGenerator(Of Topology, AppInfo).AddToChangeTree
        root.Compare(currentTopology, previousTopology, "LexicalKey", Me, previous, Function(t, x) x.LexicalKey, False)
        ' Enum values with no matching Case, including any value added to the enum later, are
        ' shown as "<Not Specified>" rather than failing.
        root.Compare(currentTopology, previousTopology, "DistributionSource", Me, previous, Function(t, x)
                                                                                                 Select Case x.DistributionSource
                                                                                                     Case AppDistributionSource.FolderPath
                                                                                                         Return "Folder Path"
                                                                                                     Case AppDistributionSource.NuGetPackage
                                                                                                         Return "NuGet"
                                                                                                     Case AppDistributionSource.API
                                                                                                         Return "API"
                                                                                                     Case Else
                                                                                                         Return "<Not Specified>"
                                                                                                 End Select
                                                                                             End Function, False)
        root.Compare(currentTopology, previousTopology, "NuGetPackageID", Me, previous, Function(t, x) x.NuGetPackageID, False)
        root.Compare(currentTopology, previousTopology, "Description", Me, previous, Function(t, x) x.Description, False)
        root.Compare(currentTopology, previousTopology, "IsolationLevels", Me, previous, Function(t, x)
                                                                                              ' A value of zero means no level is set and is shown
                                                                                              ' as "<Not Specified>"; otherwise the names are
                                                                                              ' joined with a comma and no space, in the fixed
                                                                                              ' order of the checks below, so NoContext combined
                                                                                              ' with Account gives "No Context,Account".
                                                                                              If x.SupportedIsolationLevels = 0 Then
                                                                                                  Return "<Not Specified>"
                                                                                              Else
                                                                                                  Dim iLevels As New List(Of String)
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.NoContext) Then iLevels.Add("No Context")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.Account) Then iLevels.Add("Account")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.AccountNode) Then iLevels.Add("Account Node")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.AccountNodeGroup) Then iLevels.Add("Account Node Group")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.AccountGroup) Then iLevels.Add("Account Group")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.Workstation) Then iLevels.Add("Workstation")
                                                                                                  If x.SupportedIsolationLevels.HasFlag(AppIsolationLevel.User) Then iLevels.Add("User")
                                                                                                  Return String.Join(",", iLevels)
                                                                                              End If
                                                                                          End Function, False)
        ' Every value not listed falls to "<Not Specified>", including the enum's own default 0
        ' unless one of these members equals it.
        root.Compare(currentTopology, previousTopology, "Instancing", Me, previous, Function(t, x)
                                                                                         Select Case x.InstancingMode
                                                                                             Case AppInstancingMode.Topology
                                                                                                 Return "Once Per Topology"
                                                                                             Case AppInstancingMode.Host
                                                                                                 Return "Once Per Host"
                                                                                             Case AppInstancingMode.DeploymentGroup
                                                                                                 Return "Deployment Group"
                                                                                             Case Else
                                                                                                 Return "<Not Specified>"
                                                                                         End Select
                                                                                     End Function, False)
        root.Compare(currentTopology, previousTopology, "SettingsStorage", Me, previous, Function(t, x)
                                                                                              Select Case x.SettingsStorage
                                                                                                  Case AppSettingsStorage.TopologyFile
                                                                                                      Return "Topology File"
                                                                                                  Case AppSettingsStorage.ESMRoot
                                                                                                      Return "ESMRoot"
                                                                                                  Case Else
                                                                                                      Return "<Not Specified>"
                                                                                              End Select
                                                                                          End Function, False)
        ' The Components dictionary is passed through as is, so ChangeTree.Compare receives a
        ' keyed collection here rather than a string.
        root.Compare(currentTopology, previousTopology, "Components", Me, previous, Function(t, x) x.Components, False)
        ' ImageCacheKey is the only comparison that passes True as the final argument; every other
        ' call passes False.
        root.Compare(currentTopology, previousTopology, "ImageCacheKey", Me, previous, Function(t, x) x.ImageCacheKey, True)
        root.Compare(currentTopology, previousTopology, "Disabled", Me, previous, Function(t, x) x.Disabled, False)
        root.Compare(currentTopology, previousTopology, "Versions", Me, previous, Function(t, x) x.Versions, False)
        root.Compare(currentTopology, previousTopology, "Version Assignments", Me, previous, Function(t, x)
                                                                                                 ' The result is a sorted map from group name to
                                                                                                 ' version, so the display is readable and ordered,
                                                                                                 ' and both snapshots are keyed the same way.
                                                                                                 Dim assignment As New SortedDictionary(Of String, String)
                                                                                                 For Each dg In x.DeploymentGroupDefaultVersions
                                                                                                     ' SingleOrDefault throws InvalidOperationException
                                                                                                     ' if two deployment groups share this InstanceID. An
                                                                                                     ' entry whose group is not in topology t is dropped
                                                                                                     ' silently rather than reported.
                                                                                                     Dim group = t.DeploymentGroups.Values.SingleOrDefault(Function(z) z.InstanceID = dg.Key)
                                                                                                     ' Add throws ArgumentException if two distinct
                                                                                                     ' groups share the same Name, because the map is
                                                                                                     ' keyed by name.
                                                                                                     If group IsNot Nothing Then assignment.Add(group.Name, dg.Value)
                                                                                                 Next
                                                                                                 ' If a deployment group is itself named "SYS", this
                                                                                                 ' Add throws on the duplicate key.
                                                                                                 If Not String.IsNullOrEmpty(x.SysBasedDeploymentDefaultVersion) Then assignment.Add("SYS", x.SysBasedDeploymentDefaultVersion)
                                                                                                 Return assignment
                                                                                             End Function, False)
        root.Compare(currentTopology, previousTopology, "Instances", Me, previous, Function(t, x)
                                                                                       ' Instances are re-keyed by their string Key, so
                                                                                       ' their order in the output no longer depends on the
                                                                                       ' Guid dictionary's enumeration order.
                                                                                       Dim instances As New SortedDictionary(Of String, AppInstanceInfo)
                                                                                       For Each i In x.Instances.Values
                                                                                           ' Add throws if two instances share a Key, and a
                                                                                           ' Nothing key raises ArgumentNullException.
                                                                                           instances.Add(i.Key, i)
                                                                                       Next
                                                                                       Return instances
                                                                                   End Function, False)
        ' The condition is a lambda that IncludeError evaluates, but the message is built
        ' immediately; this check covers an empty or Nothing root folder and is mutually exclusive
        ' with the next check.
        root.IncludeError("Root Distribution Path Missing", $"The app '{Me.Name}' is set for Folder distribution but the topology root folder is missing", Function() Me.DistributionSource = AppDistributionSource.FolderPath AndAlso String.IsNullOrEmpty(currentTopology.DistributionRootFolder))
        ' Directory.Exists returns False for a path that names a file, is inaccessible or is
        ' malformed, so any of these is reported as invalid; the check runs against the file
        ' system of the machine building the change tree.
        root.IncludeError("Root Distribution Path Invalid", $"The app '{Me.Name}' is set for Folder distribution but the root folder '{currentTopology.DistributionRootFolder}' is invalid", Function() Me.DistributionSource = AppDistributionSource.FolderPath AndAlso Not String.IsNullOrEmpty(currentTopology.DistributionRootFolder) AndAlso Not Directory.Exists(currentTopology.DistributionRootFolder))
    End Sub
#End Region

End Class
