' Holds the app, version, instance keys and method of one job action, reports how two such actions
' differ to a ChangeTree, and copies itself through Json.NET. Clone's copy carries only what that
' serializer writes and reads back.
Imports Newtonsoft.Json

Public Class JobActionInfo
    Implements IChangeTreeGenerator(Of Topology, JobActionInfo)

#Region "IChangeTreeGenerator"

    ''' <summary>
    ''' Instance keys are sorted and comma-joined before comparison, so keys that differ only in
    ''' order produce no change entry; the action is compared as its AppMethodInfo object.
    ''' </summary>
    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As JobActionInfo) Implements IChangeTreeGenerator(Of Topology, JobActionInfo).AddToChangeTree
        ' Side Note: AppMethodInfo can be a property on this object, it does not have to be a child object.
        root.Compare(Of Topology, JobActionInfo)(currentTopology, previousTopology, "AppInstances", Me, previous, Function(t, x) Extensions.EnumerableAsString(x.AppInstanceKeys.OrderBy(Function(z) z)), False)
        root.Compare(Of Topology, JobActionInfo, AppMethodInfo)(currentTopology, previousTopology, "Action", Me, previous, Function(t, x) x.AppMethodInfo, False)
    End Sub

#End Region

#Region "Data Variables"

    Private _AppID As Guid
    Private _Version As Version
    ''' <summary>
    ''' Starts as an empty list so a new instance can be compared and sorted without first assigning
    ''' keys.
    ''' </summary>
    Private _AppInstanceKeys As New List(Of String)

    Private _AppMethodInfo As AppMethodInfo

#End Region

    Public Function Clone() As JobActionInfo
        Return JsonConvert.DeserializeObject(Of JobActionInfo)(JsonConvert.SerializeObject(Me))
    End Function

#Region "Public Properties"

    Property AppID() As Guid
        Get
            Return _AppID
        End Get
        Set(ByVal value As Guid)
            _AppID = value
        End Set
    End Property

    Public Property Version As Version
        Get
            Return _Version
        End Get
        Set(value As Version)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live list, so callers adding keys change this object directly.
    ''' </summary>
    Property AppInstanceKeys() As List(Of String)
        Get
            Return _AppInstanceKeys
        End Get
        Set(ByVal Value As List(Of String))
            _AppInstanceKeys = Value
        End Set
    End Property

    Public Property AppMethodInfo() As AppMethodInfo
        Get
            Return _AppMethodInfo
        End Get
        Set(ByVal new_value As AppMethodInfo)
            _AppMethodInfo = new_value
        End Set
    End Property

#End Region

End Class
