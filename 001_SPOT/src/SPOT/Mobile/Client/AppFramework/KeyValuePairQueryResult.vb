' Bundles a typed Value with HasValue, JSONInvalid and Exception as public fields.
Namespace SPOT.Mobile.Client.AppFramework

Public Class KeyValuePairQueryResult(Of TValue)
    Public HasValue As Boolean
    Public JSONInvalid As Boolean
    Public Exception As Exception
    Public Value As TValue
End Class

End Namespace
