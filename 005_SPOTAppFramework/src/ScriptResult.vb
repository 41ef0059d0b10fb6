''' <summary>
''' Carries a script's outcome as a Kind with an optional value or exception, which separates a
''' specified value from "use default", "empty" and exception outcomes. The non-generic ScriptResult
''' class provides a factory for each kind. Conversions let a plain value become a SpecifiedValue
''' result and let that result be read back as a value. The equality operators compare only the
''' wrapped Value with a plain value.
''' </summary>
Public Class ScriptResult(Of T)
    Inherits CrossAppDomainObject
    ' Implementing equality operators
    ' See: https://blogs.msdn.microsoft.com/vbteam/2009/01/19/whidbey-expression-trees-something-nice-from-dev10.aspx
    ' See: http://vb.net-informations.com/communications/operator-overloading.htm
    ' See: https://msdn.microsoft.com/en-us/library/2h0h31f3.aspx

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Marks the result as SpecifiedValue even when value is Nothing. The parameterless constructor
    ''' leaves Kind as Empty.
    ''' </summary>
    Public Sub New(value As T)
        Me.Kind = ScriptResultValueKind.SpecifiedValue
        Me.Value = value
    End Sub

    Public Property Kind As ScriptResultValueKind = ScriptResultValueKind.Empty
    Public Property Value As T
    Public Property Exception As Exception

    ' Convert value to ScriptResult(Of value)

    Public Shared Widening Operator CType(ByVal value As T) As ScriptResult(Of T)
        ' Routed through FromValue, so the result's Kind is SpecifiedValue.
        Return ScriptResult.FromValue(value)
    End Operator

    ' Convert ScriptResult(Of value) to value

    Public Shared Narrowing Operator CType(ByVal value As ScriptResult(Of T)) As T
        ' Empty, UseDefault and Exception results all convert to T's default. For Integer that is
        ' 0, which cannot be told apart from a specified 0.
        If value.Kind <> ScriptResultValueKind.SpecifiedValue Then
            Return Nothing
        Else
            Return value.Value
        End If
    End Operator

    ' Comparing a value to a Result(Of T)

    Public Shared Operator =(ByVal value As T, ByVal result As ScriptResult(Of T)) As Boolean
        If result Is Nothing Then Return False
        ' Kind is not consulted. An Empty ScriptResult(Of Integer) holds Value 0, so comparing it
        ' with 0 returns True.
        Return If((result.Value Is Nothing), (value Is Nothing), result.Value.Equals(value))
    End Operator

    Public Shared Operator <>(ByVal value As T, ByVal result As ScriptResult(Of T)) As Boolean
        Return Not (value = result)
    End Operator

    Public Shared Operator =(ByVal result As ScriptResult(Of T), ByVal value As T) As Boolean
        ' Delegates to the value-first overload, so both argument orders give the same answer.
        Return value = result
    End Operator

    Public Shared Operator <>(ByVal result As ScriptResult(Of T), ByVal value As T) As Boolean
        Return Not (result = value)
    End Operator

    ' Comparing a Result(Of T) to a value

    Public Overloads Function Equals(ByVal other As T) As Boolean

        Return If((Me.Value Is Nothing), (other Is Nothing), Me.Value.Equals(other))

    End Function

    Public Overrides Function Equals(ByVal other As Object) As Boolean

        ' Compares Value with the object passed. A Nothing Value matches only a Nothing argument,
        ' and a Nothing argument never matches a non-Nothing Value.
        Return If((Value Is Nothing), (other Is Nothing), (If((other Is Nothing), False, Me.Value.Equals(other))))

    End Function

End Class

Public Class ScriptResult
    Public Shared Function FromValue(Of T)(value As T) As ScriptResult(Of T)
        Return (New ScriptResult(Of T)(value))
    End Function

    Public Shared Function UseDefault(Of T)() As ScriptResult(Of T)

        ' Value stays at T's default. The Kind tells the consumer to apply its own default instead
        ' of this value.
        Return New ScriptResult(Of T) With {.Kind = ScriptResultValueKind.UseDefault}
    End Function

    Public Shared Function AsEmpty(Of T)() As ScriptResult(Of T)

        Return New ScriptResult(Of T) With {.Kind = ScriptResultValueKind.Empty}
    End Function

    Public Shared Function AsException(Of T)(ex As Exception) As ScriptResult(Of T)

        ' Value stays at T's default, and the exception travels in Exception.
        Return New ScriptResult(Of T) With {.Kind = ScriptResultValueKind.Exception, .Exception = ex}
    End Function


End Class
