Imports System.Linq
Imports System.Text

''' <summary>
''' Represents a Version identifier, both the current version and upgrade
''' from version.
''' </summary>
Partial Public Class Version
    Inherits CrossAppDomainObject
    Implements IEquatable(Of Version), IEquatable(Of String)
#Region " Constructors "
    ''' <summary>
    ''' Defaults the version to the null or blank version.
    ''' </summary>
    Public Sub New()
        ' A blank specifier leaves Major, Minor, Build and Revision as Nothing, which is the fully
        ' wildcard version.
        Me.New(String.Empty)
    End Sub

    ''' <summary>
    ''' Constructor where the specifier indicate the version.
    ''' version is of the format val1.val2.val3.val4 where
    ''' val4 is in the fomat  #-modifier. 
    ''' </summary>
    ''' <param name="specifier"></param>
    Public Sub New(ByVal specifier As String)
        Try
            ' Whitespace-only input is treated the same as empty.
            If (String.IsNullOrEmpty(specifier) OrElse (specifier.Trim = String.Empty)) Then
                Exit Sub
            End If
            ' Parts are read left to right, and reading stops at the first "*" or at the end;
            ' every later part stays Nothing. "1.*.5" gives Major 1 with the rest Nothing.
            ' Segments after the fourth are ignored, so "1.2.3.4.5" reads as 1.2.3.4.
            Dim majorMinorBuildRevision = specifier.Split("."c)
            ' Only the first segment is trimmed before the "*" test. A later segment must be
            ' exactly "*", otherwise it goes to Integer.Parse.
            If majorMinorBuildRevision(0).Trim <> "*" Then
                Me.Major = Integer.Parse(majorMinorBuildRevision(0))
                If majorMinorBuildRevision.Length > 1 Then
                    If majorMinorBuildRevision(1) <> "*" Then
                        Me.Minor = Integer.Parse(majorMinorBuildRevision(1))
                        If majorMinorBuildRevision.Length > 2 Then
                            If majorMinorBuildRevision(2) <> "*" Then
                                Me.Build = Integer.Parse(majorMinorBuildRevision(2))
                                If majorMinorBuildRevision.Length > 3 Then
                                    If majorMinorBuildRevision(3) <> "*" Then
                                        Dim revisionSpecialVersionPair = majorMinorBuildRevision(3)
                                        ' The last hyphen splits revision from special version, so
                                        ' "4-beta" gives Revision 4 and SpecialVersion "beta". A
                                        ' hyphen at position 0 does not split, so "-5" parses as
                                        ' Revision -5. "4-rc-1" fails because "4-rc" is not a
                                        ' number.
                                        Dim d = revisionSpecialVersionPair.LastIndexOf("-")
                                        If d > 0 Then
                                            Me.Revision = Integer.Parse(revisionSpecialVersionPair.Substring(0, d))
                                            Me.SpecialVersion = revisionSpecialVersionPair.Substring(d + 1)
                                        Else
                                            Me.Revision = Integer.Parse(revisionSpecialVersionPair)
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' Any parse failure, including a non-numeric or overflowing segment, surfaces as
            ' ArgumentOutOfRangeException with the original exception as inner exception.
            Throw New ArgumentOutOfRangeException(String.Format("Version specifier '{0}' is not a valid format", specifier), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Specifies version numbers.
    ''' </summary>
    ''' <param name="major"></param>
    ''' <param name="minor"></param>
    ''' <param name="build"></param>
    ''' <param name="revision"></param>
    ''' <param name="specialVersion">Maximum of 4 chars.</param>
    Public Sub New(ByVal major As Integer, ByVal minor As Integer, ByVal build As Integer, ByVal revision As Integer, Optional ByVal specialVersion As String = "")
        ' Every part is set, so this constructor cannot produce a wildcard version.
        Me.Major = major
        Me.Minor = minor
        Me.Build = build
        Me.Revision = revision
        Me.SpecialVersion = specialVersion
    End Sub
#End Region
#Region " Properties "
    ''' <summary>
    ''' Specifies the major version number or [* {no formal release since 1]
    ''' </summary>
    ''' <remarks>A null version is when the major number is indeterminate..</remarks>
    Public Property Major() As Integer?

    ''' <summary>
    ''' Specifies the minor version number [* {minor release}]
    ''' </summary>
    Public Property Minor() As Integer?

    ''' <summary>
    ''' Specifies optional build or {maintenance release}]
    ''' </summary>
    Public Property Build() As Integer?

    ''' <summary>
    ''' Specifies optional revsion or [{hot fix} Non-null revision indicates
    ''' that the special build string follows]
    ''' </summary>
    Public Property Revision() As Integer?

    ''' <summary>
    ''' Specifies optional special version string for terms like "RC1", "beta", 
    ''' or other[ specific versions]
    ''' </summary>
    Public Property SpecialVersion() As String = String.Empty
#End Region
#Region " Private Methods "
    ''' <summary>
    ''' Called to determine if this version is less than the one passed in.
    ''' </summary>
    ''' <param name="version"></param>
    ''' <returns></returns>
    ''' <remarks>This boolean result is used to assert the range of versions that can be upgraded.</remarks>
    Private Function LessThan(ByVal version As Version) As Boolean
        ' A Nothing argument gives False, so neither < nor > holds against Nothing.
        If (version Is Nothing) Then
            Return False
        End If
        ' At each part, Nothing on both sides ends the comparison as True. Nothing only here gives
        ' False, and Nothing only on the other side gives True.
        If (Me.Major Is Nothing AndAlso version.Major Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Major Is Nothing AndAlso version.Major IsNot Nothing) Then
            Return False
        ElseIf (Me.Major IsNot Nothing AndAlso version.Major Is Nothing) Then
            Return True
        ElseIf (Me.Major > version.Major) Then
            Return False ' ok, <
        ElseIf (Me.Major < version.Major) Then
            Return True
        End If

        ' major is less than or equal to other
        If (Me.Minor Is Nothing AndAlso version.Minor Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Minor Is Nothing AndAlso version.Minor IsNot Nothing) Then
            Return False
        ElseIf (Me.Minor IsNot Nothing AndAlso version.Minor Is Nothing) Then
            Return True
        ElseIf (Me.Minor > version.Minor) Then
            Return False ' ok, <
        ElseIf (Me.Minor < version.Minor) Then
            Return True
        End If

        'minor is less than or equal to other
        If (Me.Build Is Nothing AndAlso version.Build Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Build Is Nothing AndAlso version.Build IsNot Nothing) Then
            Return False
        ElseIf (Me.Build IsNot Nothing AndAlso version.Build Is Nothing) Then
            Return True
        ElseIf (Me.Build > version.Build) Then
            Return False ' ok, <
        ElseIf (Me.Build < version.Build) Then
            Return True
        End If

        'build is less than or equal to other
        If (Me.Revision Is Nothing AndAlso version.Revision Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Revision Is Nothing AndAlso version.Revision IsNot Nothing) Then
            Return False
        ElseIf (Me.Revision IsNot Nothing AndAlso version.Revision Is Nothing) Then
            Return True
        ElseIf (Me.Revision > version.Revision) Then
            Return False ' ok, <
        ElseIf (Me.Revision < version.Revision) Then
            Return True
        End If

        'reviston is less than or equal to others
        ' When all numeric parts tie, neither equal versions nor ones that differ only in their
        ' special version strings are less.
        Return False
    End Function

    ''' <summary>
    ''' Called to determine if this version is greater than the one passed in.
    ''' </summary>
    ''' <param name="version"></param>
    ''' <returns></returns>
    ''' <remarks>This boolean result is used to assert the range of versions that can be upgraded.</remarks>
    Private Function GreaterThan(ByVal version As Version) As Boolean
        If (version Is Nothing) Then
            Return False
        End If
        ' A part set here but Nothing on the other side gives False. Otherwise Nothing on either
        ' side ends the comparison as True.
        If (Me.Major IsNot Nothing AndAlso version.Major Is Nothing) Then
            Return False ' ok, <
        ElseIf (Me.Major Is Nothing OrElse version.Major Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Major IsNot Nothing AndAlso version.Major IsNot Nothing) Then
            If (Me.Major < version.Major) Then
                Return False ' ok, <
            ElseIf (Me.Major > version.Major) Then
                Return True
            End If
        End If

        ' major is less than or equal to other
        If (Me.Minor IsNot Nothing AndAlso version.Minor Is Nothing) Then
            Return False ' ok, <
        ElseIf (Me.Minor Is Nothing OrElse version.Minor Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Minor IsNot Nothing AndAlso version.Minor IsNot Nothing) Then
            If (Me.Minor < version.Minor) Then
                Return False ' ok, <
            ElseIf (Me.Minor > version.Minor) Then
                Return True
            End If
        End If

        'minor is less than or equal to other
        If (Me.Build IsNot Nothing AndAlso version.Build Is Nothing) Then
            Return False ' ok, <
        ElseIf (Me.Build Is Nothing OrElse version.Build Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Build IsNot Nothing AndAlso version.Build IsNot Nothing) Then
            If (Me.Build < version.Build) Then
                Return False ' ok, <
            ElseIf (Me.Build > version.Build) Then
                Return True
            End If
        End If

        'build is less than or equal to other
        If (Me.Revision IsNot Nothing AndAlso version.Revision Is Nothing) Then
            Return False ' ok, <
        ElseIf (Me.Revision Is Nothing OrElse version.Revision Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Revision IsNot Nothing AndAlso version.Revision IsNot Nothing) Then
            If (Me.Revision < version.Revision) Then
                Return False ' ok, <
            ElseIf (Me.Revision > version.Revision) Then
                Return True
            End If
        End If

        'revision is less than or equal to others
        Return False
    End Function

#End Region
#Region " Public Methods "

    ''' <summary>
    ''' Output stops at the first Nothing part and writes "*" there, so Major 1, Minor 2 with Build
    ''' Nothing prints "1.2.*". A Nothing Major prints "*".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.Major Is Nothing Then
            Return "*"
        End If
        Dim sb As New StringBuilder
        sb.Append(String.Format("{0}.", Me.Major))
        If Me.Minor Is Nothing Then
            sb.Append("*")
        Else
            sb.Append(Me.Minor)
            sb.Append(".")
            If Me.Build Is Nothing Then
                sb.Append("*")
            Else
                sb.Append(Me.Build)
                sb.Append(".")
                If Me.Revision Is Nothing Then
                    sb.Append("*")
                Else
                    sb.Append(Me.Revision)
                    If (Me.SpecialVersion <> String.Empty) Then
                        sb.Append(String.Format("-{0}", Me.SpecialVersion))
                    End If
                End If
            End If
        End If
        Return sb.ToString()
    End Function
#End Region
#Region " Operators "

    Private Function RefEquals(ByVal version As Version) As Boolean Implements IEquatable(Of Version).Equals
        If (version Is Nothing) Then
            Return False
        End If
        ' The same instance is equal without comparing parts.
        If (ReferenceEquals(version, Me)) Then
            Return True
        End If
        If (Me.Major Is Nothing OrElse version.Major Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Major IsNot Nothing AndAlso version.Major IsNot Nothing) Then
            If (Me.Major <> version.Major) Then
                Return False ' ok, <
            End If
        End If

        ' major is less than or equal to other
        If (Me.Minor Is Nothing OrElse version.Minor Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Minor IsNot Nothing AndAlso version.Minor IsNot Nothing) Then
            If (Me.Minor <> version.Minor) Then
                Return False ' ok, <
            End If
        End If

        'minor is less than or equal to other
        If (Me.Build Is Nothing OrElse version.Build Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Build IsNot Nothing AndAlso version.Build IsNot Nothing) Then
            If (Me.Build <> version.Build) Then
                Return False ' ok, <
            End If
        End If

        'build is less than or equal to other
        If (Me.Revision Is Nothing OrElse version.Revision Is Nothing) Then
            Return True ' ok, ==
        ElseIf (Me.Revision IsNot Nothing AndAlso version.Revision IsNot Nothing) Then
            If (Me.Revision <> version.Revision) Then
                Return False ' ok, <
            End If
        End If

        'revision is less than other
        Return True
    End Function

    Private Function StringEquals(ByVal other As String) As Boolean Implements IEquatable(Of String).Equals
        ' A malformed string throws ArgumentOutOfRangeException from the constructor instead of
        ' returning False.
        Return Me.RefEquals(New Version(other))
    End Function
    ''' <summary>
    ''' Two Nothing operands are equal and one Nothing operand is unequal. Only when both are set
    ''' does the comparison reach RefEquals.
    ''' </summary>
    Public Shared Operator =(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        If (version1 Is Nothing AndAlso version2 IsNot Nothing) Then
            Return False
        ElseIf (version1 IsNot Nothing AndAlso version2 Is Nothing) Then
            Return False
        ElseIf (version1 Is Nothing AndAlso version2 Is Nothing) Then
            Return True
        Else
            Return version1.RefEquals(version2)
        End If
    End Operator
    Public Shared Operator <>(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        Return Not (version1 = version2)
    End Operator
    Public Shared Operator =(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        Return version1.StringEquals(versionSpecifier)
    End Operator
    Public Shared Operator <>(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        Return Not version1.StringEquals(versionSpecifier)
    End Operator
    Public Shared Operator >=(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        ' Equality is checked first, so equal versions satisfy >= before GreaterThan is consulted.
        If (version1 = version2) Then
            Return True
        End If
        Return version1.GreaterThan(version2)
    End Operator
    Public Shared Operator >=(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        ' The specifier goes through the Version constructor. An empty string becomes the fully
        ' wildcard version and a malformed one throws.
        Return version1 >= New Version(versionSpecifier)
    End Operator
    Public Shared Operator <=(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        If (version1 = version2) Then
            Return True
        End If
        Return version1.LessThan(version2)
    End Operator
    Public Shared Operator <=(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        Return version1 <= New Version(versionSpecifier)
    End Operator
    Public Shared Operator <(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        ' version1 must not be Nothing; LessThan and GreaterThan only handle a Nothing right-hand
        ' operand.
        Return version1.LessThan(version2)
    End Operator
    Public Shared Operator >(ByVal version1 As Version, ByVal version2 As Version) As Boolean
        Return version1.GreaterThan(version2)
    End Operator
    Public Shared Operator <(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        Return version1.LessThan(New Version(versionSpecifier))
    End Operator
    Public Shared Operator >(ByVal version1 As Version, ByVal versionSpecifier As String) As Boolean
        Return version1.GreaterThan(New Version(versionSpecifier))
    End Operator
#End Region

End Class
