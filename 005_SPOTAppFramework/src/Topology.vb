' Defines the topology records for app instances, app versions, app manifests, deployment groups
' and id-with-properties pairs, all deriving from CrossAppDomainObject. Instance, version and
' deployment group records implement IChangeTreeGenerator, and each feeds chosen fields into a
' ChangeTree by comparing itself with its counterpart from a previous Topology. An app instance
' can also build a readable key. It does this by looking up its app and deployment group in a
' Topology and, when scoped, querying that group's ESMRoot database for the scope's name. Its
' effective version falls back from its own version to a default stored on its app.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Public Class AppInstanceInfo
    Inherits CrossAppDomainObject
    Implements IChangeTreeGenerator(Of Topology, AppInstanceInfo)

    Public Property InstanceID As Guid
    Public Property Key As String
    ''' <summary>
    ''' This is a public field rather than a property. Json.NET serializes public fields by default,
    ''' so Clone still copies it, and it is compared under "Lexical Key".
    ''' </summary>
    Public PublishableLexicalKey As String
    Public Property AppID As Guid
    ''' <summary>
    ''' When this has no value, GenerateKey stops after the app part, EffectiveVersion uses the
    ''' system-based default, and GetDBValue returns an empty string.
    ''' </summary>
    Public Property DeploymentGroupID As Guid?
    Public Property SPAccountID As Guid?
    Public Property SPAccountGroupID As Guid?
    Public Property SPAccountNodeGroupID As Guid?
    Public Property SPAccountNodeID As Guid?
    Public Property SPWorkstationID As Guid?
    Public Property SPUserID As Guid?
    Public Property CurrentVersion As Version
    Public Property NextVersion As Version
    Public Property Properties As New SortedDictionary(Of String, String)

    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppInstanceInfo) Implements IChangeTreeGenerator(Of Topology, AppInstanceInfo).AddToChangeTree
        ' A missing CurrentVersion is shown as "<Use Default>", so switching between an explicit
        ' and an inherited version still appears as a change.
        root.Compare(currentTopology, previousTopology, "Version", Me, previous, Function(t, x) If(x.CurrentVersion?.ToString, "<Use Default>"))
        root.Compare(currentTopology, previousTopology, "Lexical Key", Me, previous, Function(t, x) x.PublishableLexicalKey)
        root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties)
    End Sub

    ''' <summary>
    ''' Example: the app's LexicalKey is "abc", the group is named "Prod", and only SPAccountNodeID
    ''' is set. The NodeKey is looked up and the result is "ABC:Prod:N=" followed by that key. An
    ''' app missing from the topology contributes its AppID text instead.
    ''' </summary>
    Public Function GenerateKey(t As Topology) As String
        Dim sb As New Text.StringBuilder
        Dim app = t.Apps.Values.FirstOrDefault(Function(x) x.InstanceID = Me.AppID)
        sb.Append(If(app?.LexicalKey?.ToUpper, Me.AppID.ToString))
        If Not DeploymentGroupID.HasValue Then Return sb.ToString
        sb.Append(":")
        Dim deploymentGroup = t.DeploymentGroups.Values.FirstOrDefault(Function(x) x.InstanceID = Me.DeploymentGroupID.Value)
        ' When the group is not in the topology, a marker is appended and no database lookup
        ' happens.
        If deploymentGroup Is Nothing Then
            sb.Append("DEPLOYMENTGROUPNOTFOUND")
            Return sb.ToString
        End If
        sb.Append(deploymentGroup.Name)
        sb.Append(":")
        ' The account form is used only when the account is the sole scope id set. Otherwise node
        ' group, account group, node, workstation and user are tried in that order, and the first
        ' one present wins. With no scope id set, the key ends in a trailing colon, such as
        ' "ABC:Prod:".
        If SPAccountID.HasValue AndAlso Not SPAccountNodeGroupID.HasValue AndAlso Not SPAccountGroupID.HasValue AndAlso Not SPAccountNodeID.HasValue AndAlso Not SPWorkstationID.HasValue AndAlso Not SPUserID.HasValue Then
            sb.Append("A=")
            ' GetDBValue returns an empty string when no row matches, so the key then ends right
            ' after the "A=" prefix.
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT AccountID as Name FROM SPAccount WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPAccountID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        If SPAccountNodeGroupID.HasValue Then
            sb.Append("NG=")
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT AccountNodeGroupID as Name FROM SPAccountNodeGroup WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPAccountNodeGroupID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        If SPAccountGroupID.HasValue Then
            sb.Append("AG=")
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT Name FROM SPAccountGroup WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPAccountGroupID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        If SPAccountNodeID.HasValue Then
            sb.Append("N=")
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT NodeKey as Name FROM SPAccountNode WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPAccountNodeID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        If SPWorkstationID.HasValue Then
            sb.Append("W=")
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT LexicalKey as Name FROM SPWorkstation WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPWorkstationID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        If SPUserID.HasValue Then
            sb.Append("U=")
            sb.Append(GetDBValue(deploymentGroup, String.Format("SELECT Name FROM SPUser WITH (NOLOCK) WHERE InstanceID='{0}'", Me.SPUserID.Value.ToString), "Name").Trim)
            Return sb.ToString
        End If
        Return sb.ToString
    End Function

    'Cascades the Deployment Group Default Version.
    'If that isn't set, then this property is not set for this instance (don't change version).
    <IgnoreDataMember()>
    Public ReadOnly Property EffectiveVersion(t As Topology) As Version
        Get
            'If an instance has an explicit version specified, use that
            If Me.CurrentVersion IsNot Nothing Then Return Me.CurrentVersion

            'If not, find the associated app...
            Dim app = t.Apps.Values.FirstOrDefault(Function(x) x.InstanceID = Me.AppID)
            ' An instance whose app is not in the topology has no effective version.
            If app IsNot Nothing Then
                'If the app is for a Deployment Group, use Deployment Group default version. If not set, then no versioning for this setting.
                If Me.DeploymentGroupID.HasValue Then
                    ' A group with no entry or an empty entry yields Nothing, meaning the version
                    ' is left unchanged. A non-empty entry must parse as a Version, since New
                    ' Version throws on a malformed string.
                    Return If(app.DeploymentGroupDefaultVersions.ContainsKey(Me.DeploymentGroupID.Value) AndAlso Not String.IsNullOrEmpty(app.DeploymentGroupDefaultVersions.Item(Me.DeploymentGroupID.Value)), New Version(app.DeploymentGroupDefaultVersions.Item(Me.DeploymentGroupID.Value)), Nothing)
                Else
                    'If the app is for SysBased or System (aka Standalone), use the Sys-Based default version. If not set, then no versionsing for this setting.
                    Return If(Not String.IsNullOrEmpty(app.SysBasedDeploymentDefaultVersion), New Version(app.SysBasedDeploymentDefaultVersion), Nothing)
                End If
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The deep copy is made by a JSON round trip, so only members Json.NET serializes are carried
    ''' over, and the dictionaries are rebuilt rather than shared.
    ''' </summary>
    Public Function Clone() As AppInstanceInfo
        Return JsonConvert.DeserializeObject(Of AppInstanceInfo)(JsonConvert.SerializeObject(Me))
    End Function

    ''' <summary>
    ''' Opens a new connection to the group's ESMRoot for each call and returns the named column of
    ''' the first row. Every caller aliases its column to Name to match the default fieldName.
    ''' </summary>
    Private Function GetDBValue(d As DeploymentGroupInfo, sql As String, Optional fieldName As String = "Name") As String
        If Not DeploymentGroupID.HasValue Then Return String.Empty

        Using conn As New SqlConnection(d.ESMRoot.ConnectionString)
            conn.Open()
            Using cmd As New SqlCommand(sql, conn)
                Using reader = cmd.ExecuteReader()
                    ' Checking for rows first lets an unmatched id give an empty string instead of
                    ' a read with no current row.
                    If Not reader.HasRows Then Return String.Empty
                    reader.Read()
                    Return CStr(reader(fieldName))
                End Using
            End Using
        End Using
    End Function

End Class

''' <summary>
''' The change tree compares Version, BuildDate text and Properties; DefaultProperties takes no part
''' in the comparison.
''' </summary>
Public Class AppVersionInfo
    Inherits CrossAppDomainObject
    Implements IChangeTreeGenerator(Of Topology, AppVersionInfo)

    Public Property AppID As Guid
    Public Property Version As Version
    Public Property BuildDate As DateTime
    Public Property Properties As New SortedDictionary(Of String, String)
    Public Property DefaultProperties As New SortedDictionary(Of String, String)

    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As AppVersionInfo) Implements IChangeTreeGenerator(Of Topology, AppVersionInfo).AddToChangeTree
        ' Unlike the instance's version, this calls ToString directly, so Version must be set on
        ' both the current and previous objects.
        root.Compare(currentTopology, previousTopology, "Version", Me, previous, Function(t, x) x.Version.ToString)
        root.Compare(currentTopology, previousTopology, "BuildDate", Me, previous, Function(t, x) x.BuildDate.ToString)
        root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties)
    End Sub

End Class

''' <summary>
''' Holds descriptive and distribution data for an app. It does not implement IChangeTreeGenerator,
''' so its edits are not reported in a ChangeTree.
''' </summary>
Public Class AppManifest
    Inherits CrossAppDomainObject

    Public Property ID As Guid
    Public Property Name As String
    Public Property LexicalKey As String
    Public Property DistributionSource As AppDistributionSource
    Public Property DistributionSpecifier As String
    Public Property Description As String
    Public Property ImageBytes As Byte()

End Class

Public Class DeploymentGroupInfo
    Inherits CrossAppDomainObject
    Implements IChangeTreeGenerator(Of Topology, DeploymentGroupInfo)

    ''' <summary>
    ''' Every new group gets its own id unless one is assigned later.
    ''' </summary>
    Public Property InstanceID As Guid = Guid.NewGuid
    Public Property Name As String = String.Empty
    Public Property ESMRoot As New SQLConnectionInfo
    Public Property ESMService As New SQLConnectionInfo
    Public Property APIURL As String
    Public Property Disabled As Boolean
    Public Property Properties As New SortedDictionary(Of String, String)

    Public Sub AddToChangeTree(currentTopology As Topology, previousTopology As Topology, ByRef root As ChangeTree, previous As DeploymentGroupInfo) Implements IChangeTreeGenerator(Of Topology, DeploymentGroupInfo).AddToChangeTree
        ' Connection details are compared through SecureConnectionString, while GetDBValue
        ' connects with ESMRoot.ConnectionString.
        root.Compare(currentTopology, previousTopology, "ESMRoot", Me, previous, Function(t, x) x.ESMRoot.SecureConnectionString)
        root.Compare(currentTopology, previousTopology, "ESMService", Me, previous, Function(t, x) x.ESMService.SecureConnectionString)
        root.Compare(currentTopology, previousTopology, "APIURL", Me, previous, Function(t, x) x.APIURL)
        root.Compare(currentTopology, previousTopology, "Disabled", Me, previous, Function(t, x) x.Disabled)
        root.Compare(currentTopology, previousTopology, "Properties", Me, previous, Function(t, x) x.Properties)

        ' Besides recording differences, the group attaches a warning whose condition holds when
        ' Extensions.ValueOrEmpty of APIURL gives an empty string.
        root.IncludeWarning(
            "API URL Missing",
            "The API URL is missing. Apps that depend on the API will not build.",
            Function() Extensions.ValueOrEmpty(Me.APIURL) = String.Empty)
    End Sub
End Class

Public Class GuidAndProperties
    Inherits CrossAppDomainObject

    Public Property ID As Guid
    ''' <summary>
    ''' Unlike the other classes' Properties, this one has no initializer, so it is Nothing until
    ''' assigned.
    ''' </summary>
    Public Property Properties As SortedDictionary(Of String, String)

End Class
