' Holds SQL Server connection settings as serializable data members and builds a connection string
' from them on demand. The constructor sets every string to empty and turns on integrated
' security, so a new instance yields an empty connection string until both server and database are
' filled in. ConnectionString and SecureConnectionString share one builder routine and differ only
' in whether the password is replaced by a mask, which gives a form suited to display or logging.
#Region "Using directives"

Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

#End Region

Public Class SQLConnectionInfo
	Inherits CrossAppDomainObject

	Private _ApplicationName As String
	<DataMember>
	Public Property ApplicationName As String
		Get
			Return _ApplicationName
		End Get
		Set(value As String)
			_ApplicationName = value
		End Set
	End Property

	Private _Server As String
	<DataMember>
	Public Property Server As String
		Get
			Return _Server
		End Get
		Set(value As String)
			_Server = value
		End Set
	End Property

	Private _Database As String
	<DataMember>
	Public Property Database As String
		Get
			Return _Database
		End Get
		Set(value As String)
			_Database = value
		End Set
	End Property

	Private _UserID As String
	<DataMember>
	Public Property UserID As String
		Get
			Return _UserID
		End Get
		Set(value As String)
			_UserID = value
		End Set
	End Property

	Private _Password As String
	<DataMember>
	Public Property Password As String
		Get
			Return _Password
		End Get
		Set(value As String)
			_Password = value
		End Set
	End Property

	Private _UseTrustedConnection As Boolean
	<DataMember>
	Public Property UseTrustedConnection As Boolean
		Get
			Return _UseTrustedConnection
		End Get
		Set(value As Boolean)
			_UseTrustedConnection = value
		End Set
	End Property

	Public Sub New()
		Me.ApplicationName = String.Empty
		Me.Server = String.Empty
		Me.Database = String.Empty
		Me.UserID = String.Empty
		Me.Password = String.Empty
		Me.UseTrustedConnection = True
	End Sub

	''' <summary>
	''' Excluded from serialization because it is derived from the stored members on every read.
	''' </summary>
	<IgnoreDataMember>
	Public ReadOnly Property ConnectionString As String
		Get
			Return InternalConnectionString(False)
		End Get
	End Property

	<IgnoreDataMember>
	Public ReadOnly Property SecureConnectionString As String
		Get
			Return InternalConnectionString(True)
		End Get
	End Property

	''' <summary>
	''' VB string comparison treats Nothing as equal to String.Empty, so a null or empty server or
	''' database gives an empty result; for example, Server set with Database empty returns "".
	''' </summary>
	Private Function InternalConnectionString(Optional ByVal hideValues As Boolean = False) As String
		Dim result As String
		If Me.Server = String.Empty OrElse Me.Database = String.Empty Then
			result = String.Empty
		Else
			Dim connectionStringBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
			connectionStringBuilder.IntegratedSecurity = Me.UseTrustedConnection
			' With integrated security on, the user ID and password are left out of the string
			' entirely; only SQL authentication writes them, with the password shown as *** when
			' hideValues is True.
			If Not connectionStringBuilder.IntegratedSecurity Then
				connectionStringBuilder.Password = If(hideValues, "***", Me.Password)
				connectionStringBuilder.UserID = Me.UserID
			End If

			connectionStringBuilder.DataSource = Me.Server
			connectionStringBuilder.InitialCatalog = Me.Database
			' Pooling and multiple active result sets are always on, whatever the stored settings
			' are.
			connectionStringBuilder.Pooling = True
			connectionStringBuilder.ApplicationName = Me.ApplicationName
			connectionStringBuilder.MultipleActiveResultSets = True
			result = connectionStringBuilder.ToString
		End If

		Return result
	End Function

End Class
