' Groups a resource type with its assembly, a name prefix and a string map.
Imports System.Reflection

Public Class ResourceCacheInfo
  Public ResourceType As TypeInfo
  Public ResourceAssembly As Assembly
  Public ResourcePrefix As String
  Public ResourceMap As Dictionary(Of String, String)
End Class
