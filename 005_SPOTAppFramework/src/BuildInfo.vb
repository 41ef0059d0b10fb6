''' <summary>
''' Holds the build and deployment details for an app: assembly, type, version, API endpoint and
''' key, and instance identity.
''' </summary>
Public Class BuildInfo
  Public Property AppAssembly As String
  Public Property AppType As String

  Public Property Version As String
  Public Property BuildDate As DateTime

  Public Property APIURL As String
  Public Property APIKey As String

  Public Property SecurityID As Guid
  Public Property AppInstanceID As Guid
  Public Property AppInstancePublishableLexicalKey As String

  Public Property MetaStoreLastUpdatedDateTime As DateTime
  ''' <summary>
  ''' Live updates stay off unless this is set.
  ''' </summary>
  Public Property LiveUpdateEnabled As Boolean = False

End Class
