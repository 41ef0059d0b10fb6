''' <summary>
''' Wraps an operation's outcome as a status, optional detail text, a typed Result and an optional
''' exception. Widening conversions let a method typed OperationResult(Of T) simply return a T, an
''' Exception or a ResultStatus, and the module below builds results for each status. Callers in
''' this code, such as MetaStoreNode.InitializeChildNodes, test only Result. Any result built
''' without a value keeps Result at T's default.
''' </summary>
Public Class OperationResult(Of T)
    Inherits CrossAppDomainObject

    Public Status As ResultStatus
    Public StatusDetail As String
    Public Result As T
    Public Exception As Exception

    Public Shared Widening Operator CType(ByVal value As T) As OperationResult(Of T)

        ' A bare value becomes an OK result, so "Return True" in a method returning
        ' OperationResult(Of Boolean) yields Status OK and Result True.
        Return New OperationResult(Of T) With {.Result = value, .Status = ResultStatus.OK}

    End Operator

    Public Shared Widening Operator CType(ByVal exception As Exception) As OperationResult(Of T)

        ' Goes through ExceptionResult, so Status is Exception and Result stays at T's default.
        Return OperationResultModule.ExceptionResult(Of T)(exception)

    End Operator

    Public Shared Widening Operator CType(ByVal status As ResultStatus) As OperationResult(Of T)

        ' Only Status is set. For Boolean, Result is False even when the status is OK.
        Return New OperationResult(Of T) With {.Status = status}

    End Operator

    Public Shared Narrowing Operator CType(ByVal value As OperationResult(Of T)) As T

        ' Nothing converts to T's default instead of throwing. Status is ignored, so a failed
        ' result reads as its default value.
        Return If(value Is Nothing, CType(Nothing, T), value.Result)

    End Operator

End Class

' Convenience functions to create operation results
Public Module OperationResultModule

    Public Function ExceptionResult(Of T)(ex As Exception) As OperationResult(Of T)
        Return New OperationResult(Of T) With {.Status = ResultStatus.Exception, .Exception = ex}
    End Function

    ''' <summary>
    ''' Result stays at T's default. For Boolean that is False, which callers testing Result = False
    ''' treat as a failure.
    ''' </summary>
    Public Function FailResult(Of T)(Optional detail As String = "") As OperationResult(Of T)
        Return New OperationResult(Of T) With {.Status = ResultStatus.Failed, .StatusDetail = detail}
    End Function

    Public Function CancelResult(Of T)(Optional detail As String = "") As OperationResult(Of T)
        Return New OperationResult(Of T) With {.Status = ResultStatus.Cancelled, .StatusDetail = detail}
    End Function

    Public Function WarningResult(Of T)(Optional detail As String = "") As OperationResult(Of T)
        Return New OperationResult(Of T) With {.Status = ResultStatus.Warning, .StatusDetail = detail}
    End Function

    Public Function OKResult(Of T)(value As T, Optional detail As String = "") As OperationResult(Of T)
        Return New OperationResult(Of T) With {.Status = ResultStatus.OK, .Result = value, .StatusDetail = detail}
    End Function

End Module
