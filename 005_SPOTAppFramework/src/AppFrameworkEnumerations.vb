Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.Serialization

''' <summary>
''' Defines general access roles
''' </summary>
Public Enum AccessLevel
    ''' <summary>
    ''' Basic users can see and use their instances of applications.
    ''' </summary>
    Basic
    ''' <summary>
    ''' Advanced users see fundamental settings exposed by application owners.
    ''' Advanced users provide first level support when problems
    ''' occur with applications.
    ''' </summary>
    Advanced
    ''' <summary>
    ''' System users can administer the overall system and all
    ''' applications.
    ''' </summary>
    System
    ''' <summary>
    ''' Levels that the settings trees name. Each name with the meaning of an existing level is
    ''' declared equal to it.
    ''' </summary>
    [Public]
    [Private]
    [Protected]
    Anonymous
    Customer
    Configuration
    Customization
    Customized = Customization
    [ReadOnly]
    Reader = [ReadOnly]
    ReadWrite
    ReadWriteChange
    ReadWriteNoChange
    ReadWriteConfigure
    AppStoreReadWrite
    NoAccess
    None = NoAccess
    Hidden
    Fixed
    Developer
    Development = Developer
    User = Basic
    Normal = Basic
    Standard = Basic
    Administrator = System
    SystemAdministrator = System
End Enum
''' <summary>
''' Defines the origins of appsettings and how the information is distributed.
''' </summary>
Public Enum AppDistributionSource
    ''' <summary>
    ''' Information comes from a NuGet package.
    ''' </summary>
    <EnumMember(Value:="N")>
    NuGetPackage
    ''' <summary>
    ''' Information comes from one or more folder paths.
    ''' </summary>
    <EnumMember(Value:="F")>
    FolderPath
    ''' <summary>
    ''' Information comes from the API. Typically this is Visual Studio.
    ''' </summary>
    <EnumMember(Value:="A")>
    API
End Enum
''' <summary>
''' Defines how appsettings are stored and accessed.
''' </summary>
Public Enum AppSettingsStorage
    ''' <summary>
    ''' Appsettings ara stored in a local file on or near the ESM Root machine.
    ''' </summary>
    TopologyFile
    ''' <summary>
    ''' Appsettings exist as rows in the ESM root database.
    ''' </summary>
    ESMRoot
End Enum
''' <summary>
''' An application's state represents what the application is
''' doing.
''' </summary>
Public Enum AppState
    ''' <summary>
    ''' Application is stopped on the host.
    ''' </summary>
    Stopped
    ''' <summary>
    ''' A controlled shutdown is in progress.
    ''' </summary>
    Stopping
    ''' <summary>
    ''' Graceful pause from running.
    ''' No longer processing operational workload
    ''' </summary>
    Pausing
    ''' <summary>
    ''' Paused.
    ''' </summary>
    Paused
    ''' <summary>
    ''' These members carry no explicit values, so they continue the implicit numbering: Stopped is
    ''' 0, Paused 3, Initializing 4, Running 5 and Faulted 6. Inserting a member above them shifts
    ''' every later number.
    ''' </summary>
    Initializing
    Running
    Faulted
    ''' <summary>
    ''' The state before the first run and after a stop.
    ''' </summary>
    Initial = Stopped
End Enum
''' <summary>
''' Specifies a way to restrict setting isolation 
''' level usage by basic and advanced users to 
''' increase setting isolation safety.
''' </summary>
<Flags>
Public Enum AppIsolationLevel
    ''' <summary>
    ''' Unspecified is 0 and sets no bit, so HasFlag(Unspecified) is always True; compare with = to
    ''' test for it.
    ''' </summary>
    [Unspecified] = 0
    NoContext = 1
    Account = 2
    AccountNodeGroup = 4
    AccountGroup = 8
    AccountNode = 16
    Workstation = 32
    [User] = 64
    ''' <summary>
    ''' The app runs isolated in its own process, application domain or thread.
    ''' </summary>
    PROCESS = 128
    APPDOMAIN = 256
    THREAD = 512
    ''' <summary>
    ''' All is the Or of every bit above: 1+2+4+...+512 = 1023. A new member takes the next power
    ''' of two (1024), and All must grow to 2047 to include it.
    ''' </summary>
    [All] = 1023
End Enum
''' <summary>
''' Setttings can be optionally isolated by WelreLio user accounts and workstations.
''' Application settings can be isolated by application, app version, app instance,
''' and group of application instances.
''' Isolation mode specifies what (if any) setting isolation is
''' enabled for the host assembly. 
''' </summary>
Public Enum AppIsolationMode
    ''' <summary>
    ''' Host application does not support setting isolation.
    ''' </summary>
    <EnumMember(Value:="X")>
    Unsupported
    ''' <summary>
    ''' Settings must be isolated by WelreLio account.
    ''' </summary>
    <EnumMember(Value:="A")>
    Account
    ''' <summary>
    ''' Settings can be isolated by groups of accounting nodes or WelreLio account.
    ''' </summary>
    <EnumMember(Value:="AG")>
    AccountOrAccountNodeGroup
    ''' <summary>
    ''' Settings can be isolated by WelreLio account or workstation.
    ''' </summary>
    <EnumMember(Value:="G")>
    AccountGroup
    ''' <summary>
    ''' Settings can be isolated by WelreLio account, accounting group, or accounting node.
    ''' </summary>
    <EnumMember(Value:="N")>
    AccountNode
    ''' <summary>
    ''' Settings can be isolated by WelreLio account, accounting group, or accounting node.
    ''' </summary>
    <EnumMember(Value:="W")>
    Workstation
    ''' <summary>
    ''' Settings can be isolated by application user.
    ''' </summary>
    <EnumMember(Value:="U")>
    User
End Enum
''' <summary>
''' Identifies one run-time version of an application referred to
''' as an instance. 
''' Instances execute on hosts according to property values applied to
''' the instances.
''' </summary>
Public Enum AppInstancingMode
    ''' <summary>
    ''' One or more instances of an application are specified in the
    ''' topology definition and are used to identify specific 
    ''' application components that run on specific hosts.
    ''' </summary>
    Topology
    ''' <summary>
    ''' A single instance of an application executes on one
    ''' or more hosts. On each host it executes, the instance 
    ''' uses its own node name.
    ''' </summary>
    Host
    ''' <summary>
    ''' One or more instances of an application running on application
    ''' hosts. Only one instance triggers a group state. In essence,
    ''' any instance can trigger the the group state in the event it becomes
    ''' faulted or when restarted. In the event of a host failure, one of the 
    ''' remaining instances triggers the group state.
    ''' </summary>
    DeploymentGroup
    ''' <summary>
    ''' Any number of independent instances run, each on its own device, and none is listed in the
    ''' topology.
    ''' </summary>
    MULTI_INSTANCE
End Enum
''' <summary>
''' Members are bits and combine with Or. App Or Host gives 5, and All (15) is
''' App+AppInstance+Host+HostGroup.
''' </summary>
<Flags>
Public Enum PropertyTarget
    ''' <summary>
    ''' Property or appsetting is not associated with a target.
    ''' </summary>
    Unspecified = 0
    ''' <summary>
    ''' Property or appsetting is specifically associated with
    ''' the host application
    ''' </summary>
    App = 1
    ''' <summary>
    ''' Property or appsetting is specifically associated with 
    ''' the instance(s) of an application.
    ''' </summary>
    AppInstance = 2
    ''' <summary>
    ''' Property or appsetting is specifically associated with 
    ''' one or more hosts.
    ''' </summary>
    Host = 4
    ''' <summary>
    ''' Property or appsetting is specifically associated with 
    ''' one or more host groups.
    ''' </summary>
    HostGroup = 8
    ''' <summary>
    ''' When a target is added, keep All equal to the sum of the single-bit members.
    ''' </summary>
    All = 15
End Enum
''' <summary>
''' Defines values for the runtime message durability, which specifies whether messages 
''' are persisted during transmission.
''' </summary>
Public Enum RuntimeMessageDurability
    ''' <summary>
    ''' Messages aren't persisted during sending. This is appropriate for high volume, non-critical messaging. 
    ''' </summary>
    FireAndForget
    ''' <summary>
    ''' Messages are persisted before sending. This is appropriate for low volume, critical messaging. 
    ''' </summary>
    Persist
    ''' <summary>
    ''' Messages aren't persisted during sending. Messages may arrive out of order. 
    ''' This value differs from the broker FireAndForget durability value, which delivers messages in order but may
    ''' lose messages.
    ''' </summary>
    Linearize
    ''' <summary>
    ''' Messages are persisted before sending and they arrive in order.
    ''' </summary>
    LinearizeAndPersist
End Enum
''' <summary>
''' Defines values that a message sender uses when specifying how
''' far the reliable messaging infrastructure must diffuse the message.
''' </summary>
Public Enum RuntimeMessageGrover
    ''' <summary>
    ''' Default value to use when the message volume is low and the number of recipients is small. 
    ''' </summary>
    Root
    ''' <summary>
    ''' Value to use when the message volume is high and the number of recipients is large. 
    ''' </summary>
    Routed
    ''' <summary>
    ''' Value to use in special cases that require tradeoffs; for example, when notification
    ''' traffic from legacy devices must be minimized. 
    ''' </summary>
    [Final]
End Enum
''' <summary>
''' Defines values that a message sender uses when specifying how
''' far the reliable messaging infrastructure must route the message.
''' </summary>
Public Enum RuntimeMessageTarget
    ''' <summary>
    ''' Message is sent to all services that define the URI name in the topology.
    ''' </summary>
    All
    ''' <summary>
    ''' Sends message to a single service with the URI name. When using direct routing, the
    ''' URI name is the  process and service.
    ''' </summary>
    Any
    ''' <summary>
    ''' Sends the message to a specified service using the URI name and host name.  This target 
    ''' is more reliable than Partitioned, but it does not automatically reroute the message if 
    ''' the receiving service fails or moves to a different host. 
    ''' </summary>
    Direct
    ''' <summary>
    ''' Sends the message to a service instance based on the partition value. If the message
    ''' cannot be delivered to the intended receiver, the message is either returned to the sender
    ''' or delivered to a failover instance if defined in the metastore.
    ''' </summary>
    Partitioned
End Enum
''' <summary>
''' Indicates a value level or Not Specified (UseContext).
''' </summary>
Public Enum ValueLevel
    ''' <summary>
    ''' With DataContract serialization, the EnumMember Value is written in place of the member
    ''' name, so these one-letter codes are the stored form. Renaming a member keeps the stored
    ''' form, but changing a code does not. Codes must stay unique within the enum. The numbers are
    ''' explicit, so reordering members leaves them unchanged.
    ''' </summary>
    <EnumMember(Value:="X")>
    [UseContext] = 0
    <EnumMember(Value:="R")>
    [Root] = 1
    <EnumMember(Value:="A")>
    [App] = 2
    <EnumMember(Value:="V")>
    [AppVersion] = 3
    <EnumMember(Value:="I")>
    [AppInstance] = 4
    <EnumMember(Value:="D")>
    [DeploymentGroup] = 5
    <EnumMember(Value:="G")>
    [HostGroup] = 6
    <EnumMember(Value:="H")>
    [Host] = 7
    <EnumMember(Value:="C")>
    [SPAccount] = 8
    <EnumMember(Value:="B")>
    [SPAccountGroup] = 9
    <EnumMember(Value:="S")>
    [SPAccountNode] = 10
    <EnumMember(Value:="W")>
    [SPWorkstation] = 11
    <EnumMember(Value:="U")>
    [Agent] = 12
    ''' <summary>
    ''' Other names of the levels above. Default, Model and Development name the root defaults,
    ''' Application the app and Device or Instance the app instance. They carry no code of their
    ''' own: EnumValue reads the code of the level they name.
    ''' </summary>
    [Default] = Root
    Model = Root
    Development = Root
    Application = App
    Device = AppInstance
    Instance = AppInstance
End Enum
''' <summary>
''' Indicates whether has values or not.
''' </summary>
Public Enum HasValues
    <EnumMember(Value:="N")>
    NoValues = 0 ''' Has no values.
    <EnumMember(Value:="S")>
    HasValues = 1 ''' Has values.
End Enum
''' <summary>
''' Indicates whether a value's type is Deleted, Specified
''' or another value level.
''' </summary>
Public Enum ValueKind
    ''' <summary>
    ''' Empty is 0, so an unassigned ValueKind reads as Empty.
    ''' </summary>
    <EnumMember(Value:="N")>
    [Empty] = 0 ''' Value is either not specified or can be implied.
    <EnumMember(Value:="D")>
    [UseRoot] = 1 ''' Value from a context or root topology
    <EnumMember(Value:="V")>
    [SpecifiedValue] = 2 ''' Value of app setting was specified.
    <EnumMember(Value:="S")>
    [Script] = 3 ''' Value is the result of running a script property
    ''' Setting has been mark as deleted. This switch is appropriate
    ''' to track settings that have not be "hard" or "permanently"
    ''' deleted.
    <EnumMember(Value:="X")>
    [Deleted] = 4
    ''' The state the settings' constructors leave a derived setting in: not set, so its value
    ''' can be implied from another setting.
    Primitive = Empty
End Enum
''' <summary>
''' Indicates the node's setting type.
''' DistributionAccess indicates how arbitrary values are specified 
''' and distributed.
'''     UserInterface. Value is specified using a user interface.
'''     DistributionList. Value is specified in a file and distributed.
'''     Both.
''' IsolationMethod indicates how the value is isolated.
'''     None. Value is not isolated; it pertains to the pertains to an app, app instance, enterprise, or workstation.
'''     User. Value pertains to an application user.
'''     OperatingSystem. Value pertains to a WelreLio user account.
''' </summary>
Public Enum AppParameterGeneralType
    ''' <summary>
    ''' A property, not specified as part of a dictionary or list.
    ''' </summary>
    <EnumMember(Value:="P")>
    [Property]
    ''' <summary>
    ''' Node contains a sorted dictionary of properties. Element is the property name.
    ''' </summary>
    <EnumMember(Value:="D")>
    PropertySortedDictionary
    ''' <summary>
    ''' Node contains a list of properties of the same type. Element is the property index.
    ''' </summary>
    <EnumMember(Value:="L")>
    PropertyList
End Enum
''' <summary>
''' Specifies how setting changes are distributed and monitored. 
''' </summary>
Public Enum ValueEditMode
    ''' <summary>
    ''' Element value may not be manually edited by users at all. 
    ''' Changes to the element's value take effect immediately. 
    ''' Using this setting for an element that contains a collection of objects 
    ''' allows the app to expose methods for adding or removing values from
    ''' the collection.
    ''' </summary>
    NotEditable
    ''' <summary>
    ''' Users may edit the element value within the topology file.
    ''' This version of the app framework monitors the value and
    ''' updates the value at runtime while the host app runs.
    ''' </summary>
    UseAppFrameworkEditor
    ''' <summary>
    ''' User may edit the element value within the topology file.
    ''' This version of the app framework ignores the value at runtime
    ''' while the host app runs. Instead, the host app is responsible
    ''' for registering the metastore nodes of concern and processing
    ''' changes as they occur.
    ''' </summary>
    UseCustomEditor
End Enum
''' <summary>
''' Specifies group
''' </summary>
Public Enum MetaStoreNodeTarget
    ''' <summary>
    ''' The element will be copied to both the client and 
    ''' server topologies
    ''' </summary>
    <EnumMember(Value:="U")>
    Unspecified
    ''' <summary>
    ''' The element will not be copied to the client topology.
    ''' </summary>
    <EnumMember(Value:="S")>
    ServerOnly
    ''' <summary>
    ''' The element will not be copied to the server topology.
    ''' </summary>
    <EnumMember(Value:="C")>
    ClientOnly
    ''' <summary>
    ''' The element will be copied to both the client and 
    ''' server topologies.
    ''' </summary>
    <EnumMember(Value:="A")>
    ServerAndClient
End Enum
''' <summary>
''' Specifies the supported job recurrences.
''' </summary>
Public Enum JobRecurrence
    ''' <summary>
    ''' Job will run once on a specific date and time
    ''' </summary>
    OneTimeOnly
    ''' <summary>
    ''' Job will run daily on a specific time
    ''' </summary>
    Daily
    ''' <summary>
    ''' Job will run one or more days of the week
    ''' on a specific time.
    ''' </summary>
    Weekly
    ''' <summary>
    ''' Job will run one or more days of a month.
    ''' </summary>
    Monthly
End Enum
''' <summary>
''' Minutes, Hours and Days have the same names and numbers (0, 1, 2) as in JobRepeatDurationUnit.
''' Here None (3) means no unit is selected, while the duration enum has Indefinitely as 3.
''' </summary>
Public Enum JobRepeatUnit
    [Minutes]
    [Hours]
    [Days]
    [None]
End Enum
''' <summary>
''' Specifies the unit of time a job repetition occurs or 
''' indefinitely.
''' </summary>
Public Enum JobRepeatDurationUnit
    ''' <summary>
    ''' Job will initially start at the StartDateTime and
    ''' then occur every RepeatIntervalN minutes for the 
    ''' specified RepeatDurationN minutes.
    ''' </summary>
    [Minutes]
    ''' <summary>
    ''' Job will initially start at the StartDateTime and
    ''' then occur every RepeatIntervalN hours for the 
    ''' specified RepeatDurationN hours.
    ''' </summary>
    [Hours]
    ''' <summary>
    ''' Job will initially start at the StartDateTime and
    ''' then occur every RepeatIntervalN days for the 
    ''' specified RepeatDurationN days.
    ''' </summary>
    [Days]
    ''' <summary>
    ''' Job will initially start at the StartDateTime and
    ''' then occur every RepeatIntervalN for an unspecified,
    ''' indefinite period of time.
    ''' </summary>
    [Indefinitely]
End Enum
''' <summary>
''' how the job runs.
''' </summary>
Public Enum JobHostSelection
    ''' <summary>
    ''' SingleHost is 0, so a default-initialized selection is SingleHost.
    ''' </summary>
    [SingleHost]
    [AllHosts]
End Enum
''' <summary>
''' Specifies available types of the change that
''' occurred on a node.
''' </summary>
''' <remarks>
''' Users of this library can use the first 4 in
''' </remarks>
Public Enum ChangeTreeChangeType
    ''' <summary>
    ''' Values are explicit, so reordering members does not change them. Error and Warning have
    ''' counterparts of the same name in ChangeTreeNodeType, but with different numbers.
    ''' </summary>
    NoChange = 0
    Added = 1 ''' Node or element of a topology file was added
    Changed = 2 ''' Node changed, typically a property. Also set when node was turned into a container.
    Removed = 3 ''' Node was removed from a topology file.    
    [Error] = 4
    Warning = 5
End Enum
''' <summary>
''' Implicit numbering runs from Container 0 to Warning 4. Error (3) and Warning (4) here do not
''' share numbers with Error (4) and Warning (5) in ChangeTreeChangeType, so map between the two by
''' name.
''' </summary>
Public Enum ChangeTreeNodeType
    Container
    Instance
    [Property]
    [Error]
    Warning
End Enum

''' <summary>
''' Standard is 0, so a default-initialized format is the permission-checked read.
''' DiagnosticNotSecure has to be chosen explicitly.
''' </summary>
Public Enum TopologyFileFormat
    ''' <summary>
    ''' Topology file is read based on the directory permissions.
    ''' </summary>
    [Standard]
    ''' <summary>
    ''' Topology file is read with all data in the appropriate format without checking
    ''' credentials. This corresponds to the notion of Topology Test mode that allows
    ''' direct topology file manipulation and querying.
    ''' </summary>
    DiagnosticNotSecure
End Enum

''' <summary>
''' Specifies the kind of result a ScriptResult returns.
''' </summary>
Public Enum ScriptResultValueKind
    ''' <summary>
    ''' The numbering differs from ValueKind. Here UseDefault is 0, SpecifiedValue 1 and Empty 2,
    ''' while ValueKind has Empty 0 and SpecifiedValue 2. Casting one to the other by number mixes
    ''' the meanings, so convert by name.
    ''' </summary>
    [UseDefault] ' Script failed to compute a value. Value specified when script makes the ScriptResult object is returned.
    [SpecifiedValue] ' Script returned a specific value.
    [Empty] ' Script triggered deletion of the value
    [Exception] ' Script failed to run. Exception property contains an exception value.
End Enum
''' <summary>
''' Specifies YesNo or YesNo plus Cancel.
''' </summary>
Public Enum YesNoCancel
    ''' <summary>
    ''' Yes is 0, so a default-initialized answer is Yes, not Cancel.
    ''' </summary>
    Yes
    No
    Cancel
End Enum

''' <summary>
''' Specifies general result status.
''' </summary>
Public Enum ResultStatus
    ''' <summary>
    ''' OK is 0, so a default-initialized ResultStatus reports success. Any path that can fail must
    ''' set a status explicitly.
    ''' </summary>
    [OK]
    Cancelled
    Warning
    Failed
    [Exception]
    ''' <summary>
    ''' Other names of OK. VB ignores case, so Success also answers to SUCCESS.
    ''' </summary>
    Success = OK
    Succeed = OK
End Enum

Public Enum AppComponentType
    AppFramework
    StandaloneClient
    AppCenterClient
    ''' <summary>
    ''' A platform app installs on its devices on its own, so it is a standalone client.
    ''' </summary>
    PLATFORM_APP = StandaloneClient
    ''' <summary>
    ''' A web service hosted outside the app framework hosts.
    ''' </summary>
    SERVICE
End Enum

''' <summary>
''' Optional is bracketed because it is a VB keyword. Being 0, it is the default mode.
''' </summary>
Public Enum AppUpgradeMode
    [Optional]
    Recommended
    Required
    Urgent
End Enum

''' <summary>
''' This turns edited display text back into an element. It also receives the current
''' MetaStoreValue, not only the text.
''' </summary>
Public Delegate Function DisplayToElementConverter(Of TElement)(display As String, currentValue As MetaStoreValue(Of TElement)) As TElement

''' <summary>
''' The deserializer returns a bare element, while ElementSerializer takes the whole MetaStoreValue,
''' so the two types are not exact mirrors.
''' </summary>
Public Delegate Function ElementDeserializer(Of TElement)(serialized As String) As TElement

Public Delegate Function ElementSerializer(Of TElement)(v As MetaStoreValue(Of TElement)) As String

''' <summary>
''' This runs in the opposite direction to DisplayToElementConverter and sees only the element, not
''' its MetaStoreValue.
''' </summary>
Public Delegate Function ElementToDisplayConverter(Of TElement)(v As TElement) As String

Public Delegate Function ValueEditor(Of TElement)(v As MetaStoreValue(Of TElement)) As OperationResult(Of Boolean)

Public Interface IChangeTreeGenerator(Of TRoot, TElement)
    ''' <summary>
    ''' root is ByRef, so an implementation may assign a different ChangeTree and the caller's
    ''' variable receives it.
    ''' </summary>
    Sub AddToChangeTree(currentTopology As TRoot, previousTopology As TRoot, ByRef root As ChangeTree, previousElement As TElement)
End Interface
