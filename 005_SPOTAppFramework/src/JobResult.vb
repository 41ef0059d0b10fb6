' Carries the outcome of a job run (status, detail text, exception, diagnostic lines and any
' result object), built through one shared factory per status. Each property is tagged with a
' single-letter DataMember name.
Imports System.Runtime.Serialization

Public Class JobResult
  Inherits CrossAppDomainObject

  <DataMember(Name:="S")>
  Public Property Status As ResultStatus
  <DataMember(Name:="D")>
  Public Property StatusDetail As String
  <DataMember(Name:="E")>
  Public Property Exception As Exception
  <DataMember(Name:="X")>
  Public Property DiagnosticInfo As List(Of String)
  <DataMember(Name:="R")>
  Public Property Result As Object

  ''' <summary>
  ''' The diagnostic lines are copied into a new list; when none are given, DiagnosticInfo stays
  ''' Nothing.
  ''' </summary>
  Public Shared Function ExceptionResult(Of T)(ex As Exception, Optional ByVal diagnosticinfo As IEnumerable(Of String) = Nothing) As JobResult
    Return New JobResult With {
      .Status = ResultStatus.Exception,
      .Exception = ex,
      .DiagnosticInfo = If(diagnosticinfo Is Nothing, Nothing, diagnosticinfo.ToList)
    }
  End Function

  ''' <summary>
  ''' The failure, cancel and warning factories set only the status and the detail, and the detail
  ''' defaults to an empty string.
  ''' </summary>
  Public Shared Function FailResult(Optional ByVal detail As String = "") As JobResult
    Return New JobResult With {
      .Status = ResultStatus.Failed,
      .StatusDetail = detail
    }
  End Function

  Public Shared Function CancelResult(Optional ByVal detail As String = "") As JobResult
    Return New JobResult With {
      .Status = ResultStatus.Cancelled,
      .StatusDetail = detail
    }
  End Function

  Public Shared Function WarningResult(Optional ByVal detail As String = "") As JobResult
    Return New JobResult With {
      .Status = ResultStatus.Warning,
      .StatusDetail = detail
    }
  End Function

  ''' <summary>
  ''' Only the OK factory carries a Result object; it defaults to Nothing.
  ''' </summary>
  Public Shared Function OKResult(Optional ByVal result As Object = Nothing,
                                  Optional ByVal detail As String = "") As JobResult
    Return New JobResult With {
      .Status = ResultStatus.OK,
      .StatusDetail = detail,
      .Result = result
    }
  End Function
End Class
