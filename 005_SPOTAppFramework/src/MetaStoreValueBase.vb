''' <summary>
''' An empty class that adds no members to CrossAppDomainObject.
''' </summary>
Public Class MetaStoreValueBase
    Inherits CrossAppDomainObject

End Class
