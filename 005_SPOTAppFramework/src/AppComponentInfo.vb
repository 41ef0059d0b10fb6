' Describes one app component and, when a topology changes, records in a change tree how its
' fields differ from the previous version of the same component. Each field is compared through a
' selector that the comparison applies to both this instance and the previous one, and enums and
' host assignments are compared as text. After the field comparisons, an AppFramework component of
' an enabled app is checked for at least one enabled host, and an error is added to the tree when
' it has none.
Imports System.Linq

Public Class AppComponentInfo : Inherits AppComponent : Implements IChangeTreeGenerator(Of Topology, AppComponentInfo)

    Public Property InstanceID As Guid
    Public Property LexicalKey As String
    Public Property AppID As Guid
    Public Property Name As String
    Public Property Description As String
    Public Property DistributionRelativeSpecifier As String
    Public Property Platform As String
    Public Property PlatformSpecifier As String
    Public Property ComponentType As AppComponentType
    ''' <summary>
    ''' Initialised so that a new component always has an assignment object and AddToChangeTree can
    ''' call Hosts members on it without a null check.
    ''' </summary>
    Public Property Hosts As HostAssignment = New HostAssignment

    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppComponentInfo) Implements IChangeTreeGenerator(Of Topology, AppComponentInfo).AddToChangeTree

        root.Compare(currentTopology, previousTopology, NameOf(LexicalKey), Me, previous, Function(t, x) x.LexicalKey, False)
        root.Compare(currentTopology, previousTopology, NameOf(Name), Me, previous, Function(t, x) x.Name, False)
        root.Compare(currentTopology, previousTopology, NameOf(Description), Me, previous, Function(t, x) x.Description, False)
        root.Compare(Of Topology, AppComponentInfo)(currentTopology, previousTopology, NameOf(DistributionRelativeSpecifier), Me, previous, Function(t, x) x.DistributionRelativeSpecifier, False)
        root.Compare(currentTopology, previousTopology, NameOf(Platform), Me, previous, Function(t, x) x.Platform, False)
        root.Compare(currentTopology, previousTopology, NameOf(PlatformSpecifier), Me, previous, Function(t, x) x.PlatformSpecifier, False)
        ' Compared as display text, so any ComponentType value outside the three listed ones
        ' appears as "<Not Specified>".
        root.Compare(currentTopology, previousTopology, NameOf(ComponentType), Me, previous,
                     Function(t, x)
                         Select Case x.ComponentType
                             Case AppComponentType.AppFramework
                                 Return "AppFramework"
                             Case AppComponentType.AppCenterClient
                                 Return "AppCenter Client"
                             Case AppComponentType.StandaloneClient
                                 Return "Standalone Client"
                             Case Else
                                 Return "<Not Specified>"
                         End Select
                     End Function, False)
        ' The assignment is compared by the summary it builds with the topology given to the
        ' selector, not by the HostAssignment object itself.
        root.Compare(currentTopology, previousTopology, NameOf(Hosts), Me, previous, Function(t, x) x.Hosts.AsChangeTreeSummary(t), False)

        ' Host checks run only for AppFramework components whose app is found in the current
        ' topology and is not disabled; other components never get these errors.
        If Me.ComponentType = AppComponentType.AppFramework Then
            'check if there's hosts available:
            Dim app = currentTopology.AppByID(Me.AppID)
            If Not app Is Nothing AndAlso app.Disabled = False Then
                Dim enabledHostsPossible = Hosts.ResolveAllHosts(currentTopology).Values
                If Hosts.IsHostedByAllHosts Then
                    ' For example, in all-hosts mode a topology with zero hosts gives the
                    ' "defined" error, while three hosts that are all disabled give the "enabled"
                    ' error.
                    If currentTopology.Hosts.Count = 0 Then
                        root.IncludeError("No hosts available", "The component can use any host but no hosts are defined. The component cannot run.", Nothing)
                    ElseIf Not currentTopology.Hosts.Values.Any(Function(z) z.Disabled = False) Then
                        root.IncludeError("No hosts available", "The component can use any host but no hosts are enabled. The component cannot run.", Nothing)
                    End If
                Else
                    ' With an explicit assignment, an empty resolution and a resolution made up
                    ' only of disabled hosts produce two different errors.
                    If enabledHostsPossible.Count = 0 Then
                        root.IncludeError("No hosts assigned", "No hosts are assigned to this app component. The component cannot run.", Nothing)
                    ElseIf Not enabledHostsPossible.Any(Function(z) z.Disabled = False) Then
                        root.IncludeError("No enabled hosts assigned", "Hosts are assigned to this app component but none are enabled. The component cannot run.", Nothing)
                    End If
                End If
            End If
        End If


    End Sub
End Class
