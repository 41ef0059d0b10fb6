Imports System.Reflection

''' <summary>
''' Provides the ability to dynamically inspect objects built on this framework. For instance, a property
''' child object is wrapped inside a MetaStoreProperty and subsequently inside a DynamicProxy object, and the
''' type information for the DynamicProxy object is lost. This is where this framework is invaluable.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class CrossAppDomainObject

    ''' <summary>
    ''' Returns the simple name of the first generic argument of the nearest
    ''' MetaStoreProperty(Of ) base. For a class deriving from MetaStoreProperty(Of Integer),
    ''' this is "Int32".
    ''' </summary>
    Public Function GetMetaStorePropertyGenericBaseType() As String
        Dim t = Me.GetType().GetTypeInfo.GetGenericBaseType(GetType(MetaStoreProperty(Of )))

        Return t.GetGenericArguments()(0).Name
    End Function

    ''' <summary>
    ''' Property lookup comes first, so a property hides a field of the same name. Any failure,
    ''' including an exception thrown inside the getter or a wrong count of index arguments,
    ''' surfaces only as MissingMemberException, and the inner exception is discarded.
    ''' </summary>
    Public Function DynamicGet(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Try
            'Look for a matching Property
            Dim prop = Me.GetType.GetTypeInfo.GetProperty(name)

            If prop IsNot Nothing Then
                'We have a matching property, use it.
                Return prop.GetGetMethod.Invoke(Me, args)
            End If

            Dim fld = Me.GetType.GetTypeInfo.GetField(name)

            If fld IsNot Nothing Then
                Return fld.GetValue(Me)
            End If

            'We found neither the property or the field...
            Throw New MissingMemberException($"Property or Field {name} not found on object.")
        Catch ex As Exception
            'We found neither the property or the field...
            Throw New MissingMemberException($"Property or Field {name} not found on object.")
        End Try
    End Function

    ''' <summary>
    ''' The cast is a plain CType, so a value that does not convert throws InvalidCastException
    ''' here and is not wrapped.
    ''' </summary>
    Public Function DynamicGet(Of T)(ByVal name As String, ByVal ParamArray args() As Object) As T
        Return CType(DynamicGet(name, args), T)
    End Function

    Public Sub DynamicSet(ByVal name As String, ByVal ParamArray args() As Object)
        Try
            'Look for a matching Property
            Dim prop = Me.GetType.GetTypeInfo.GetProperty(name)

            If prop IsNot Nothing Then
                'We have a matching property, use it.
                prop.GetSetMethod.Invoke(Me, args)

                Exit Sub
            End If

            Dim fld = Me.GetType.GetTypeInfo.GetField(name)

            If fld IsNot Nothing Then
                ' Only the first argument is used for a field. An empty args array fails here
                ' and is reported as MissingMemberException.
                fld.SetValue(Me, args.First)

                Exit Sub
            End If

            'We found neither the property or the field...
            Throw New MissingMemberException($"Property or Field {name} not found on object.")
        Catch ex As Exception
            'We found neither the property or the field...
            Throw New MissingMemberException($"Property or Field {name} not found on object.")
        End Try
    End Sub

    Public Function DynamicInvoke(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim Mismatch As Boolean
        Dim methods = (From x In Me.GetType.GetTypeInfo.GetMethods Where x.Name = name).ToList

        'Look for an overload with the same # of Parameters and compatible parameter types (that might have more optional parameters, but filled in).
        For Each ml In methods
            Dim params = ml.GetParameters()
            ' Mismatch is set when an argument does not fit. If it is still False after the
            ' loop, the overload fits.
            Mismatch = False

            'First Pass - look for overload with EXACTLY the same # of parameters (optional parameters not allowed)
            If params.Count = args.Count Then
                'Same # of parameters

                'Check parameter types against argument types.
                For i = 0 To params.Count - 1
                    If args(i) IsNot Nothing Then
                        If Not params(i).ParameterType.GetTypeInfo.IsAssignableFrom(args(i).GetType.GetTypeInfo) Then
                            'The parameters won't work.
                            Mismatch = True

                            Exit For
                        End If
                    End If
                Next

                If Not Mismatch Then
                    'This method overload will work.
                    Return ml.Invoke(Me, args)
                End If
            End If
        Next

        For Each ml In methods
            Dim params = ml.GetParameters()

            'Second pass - This time we'll try to marry up any overloads with MORE parameters and fill in the optional ones we ignored above.
            If params.Count >= args.Count Then
                'Check parameter types against argument types.
                Mismatch = False

                For i = 0 To args.Count - 1
                    If args(i) IsNot Nothing Then
                        If Not params(i).ParameterType.GetTypeInfo.IsAssignableFrom(args(i).GetType.GetTypeInfo) Then
                            'The parameters won't work.
                            Mismatch = True

                            Exit For
                        End If
                    End If
                Next

                For i = args.Count To params.Count - 1
                    If Not params(i).IsOptional Then Mismatch = True
                Next

                If Not Mismatch Then
                    'Invoke the method providing the default values from our pool of missing parameters.
                    Dim passedParameters(params.Count - 1) As Object

                    For i = 0 To args.Count - 1
                        passedParameters(i) = args(i)
                    Next

                    For i = args.Count To params.Count - 1
                        passedParameters(i) = params(i).DefaultValue
                    Next

                    Return ml.Invoke(Me, passedParameters)
                End If
            End If
        Next

        Throw New MissingMemberException($"Method {name} could not be found")
    End Function

    ''' <summary>
    ''' The cast is a plain CType on whatever the untyped overload returns.
    ''' </summary>
    Public Function DynamicInvoke(Of T)(ByVal name As String, ByVal ParamArray args() As Object) As T
        Return CType(DynamicInvoke(name, args), T)
    End Function

End Class
