''' <summary>
''' Carries the state of a running app instance: app, topology, version, host, the last exception
''' and its time, and the calling agent. It also holds per-session values and tags.
''' </summary>
Public Class AppRuntimeContext
  Inherits CrossAppDomainObject

  Public Property App As App
  Public Property Topology As Topology
  Public Property AppInfo As AppInfo
  Public Property AppComponentInfo As AppComponentInfo
  Public Property AppVersion As AppVersionInfo
  Public Property AppInstance As AppInstanceInfo

  Public Property AppLastException As Exception
  Public Property AppLastExceptionDate As DateTime

  Public Property Host As HostInfo
  'Conditional agent. This is used to see what agent is calling.
  Public Property AgentID As Guid?
  ''' <summary>
  ''' Both collections start out empty rather than Nothing.
  ''' </summary>
  Public Property SessionProperties As New Dictionary(Of String, Object)
  Public Property ValueTags As New SortedDictionary(Of String, String)
  Public Property ConfigOnly As Boolean = False

End Class
