' Reads and writes meta-store node instance rows in the SQL database of an app instance's
' deployment group. Each method looks up the connection string through the topology using the app
' instance's DeploymentGroupID. The two load methods turn each reader row into a
' MetaStoreNodeInstance through one shared row mapper. The bulk load can leave out values over 512
' bytes, while the single-row load always brings the full value. Saving sets version keys first,
' then saves instances, upserts the app instance record and deletes rows in one transaction, and
' every public method returns a caught exception as its result.
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports System.Linq
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports Newtonsoft.Json

Public Class MetaStoreESMRootStorageProvider
    Inherits CrossAppDomainObject


    ''' <summary>
    ''' Runs once, before the class is first used, and sets the process-wide JsonConvert defaults:
    ''' enums are written as strings, null members are dropped and output is not indented. These
    ''' defaults apply to every later JsonConvert call in the process, not just this class.
    ''' </summary>
    Shared Sub New()
        JsonConvert.DefaultSettings = Function() New JsonSerializerSettings() With {.Converters = New List(Of JsonConverter) From {New Converters.StringEnumConverter()}, .NullValueHandling = NullValueHandling.Ignore, .Formatting = Formatting.None}
    End Sub


    ''' <summary>
    ''' The caller must have already advanced the reader to a row. Columns are read by name, so each
    ''' SELECT that feeds this must return all of them, IsValueLoaded included. SPApplicationID is
    ''' taken from the app and not from the row.
    ''' </summary>
    Private Shared Function GetInstanceFromCurrentDataReaderRow(app As App, dr As SqlDataReader) As MetaStoreNodeInstance
        Dim Instance As New MetaStoreNodeInstance()
        With Instance
            .InstanceID = Guid.Parse(dr("InstanceID").ToString())
            .SPApplicationID = app.InstanceID
            .InstanceType = dr("InstanceType").ToString().Trim()
            Dim parentInstanceID As Guid
            ' If a nullable column fails to parse, the property keeps its default; for example, a
            ' NULL parent becomes an empty string, so no parent ID is set.
            If Guid.TryParse(dr("ParentSPApplicationMetaStoreNodeInstanceID").ToString.ValueOrEmpty, parentInstanceID) Then
                .ParentSPApplicationMetaStoreNodeInstanceID = parentInstanceID
            End If
            Dim spApplicationMetaStoreNodeID As Guid
            If Guid.TryParse(dr("SPApplicationMetaStoreNodeID").ToString.ValueOrEmpty, spApplicationMetaStoreNodeID) Then
                .SPApplicationMetaStoreNodeID = spApplicationMetaStoreNodeID
            End If
            Dim ordinal As Integer
            If Integer.TryParse(dr("Ordinal").ToString.ValueOrEmpty, ordinal) Then
                .Ordinal = ordinal
            End If
            .LevelType = dr("LevelType").ToString.ValueOrEmpty
            .LevelSpecifier = dr("LevelSpecifier").ToString.ValueOrEmpty
            .Tag = dr("Tag").ToString.ValueOrEmpty
            .ValueKind = dr("ValueKind").ToString.ValueOrEmpty.Trim()
            ' The value kind and serialized value are each copied into an Original property when
            ' the row is loaded.
            .OriginalValueKind = .ValueKind
            .SerializedValue = dr("SerializedValue").ToString.ValueOrEmpty
            .OriginalSerializedValue = .SerializedValue
            .VersionKey = dr("VersionKey").ToString.ValueOrEmpty
            .DisplayValue = dr("DisplayValue").ToString.ValueOrEmpty
            ' IsValueLoaded is never NULL here: both queries set it to a literal 1 or a computed
            ' 0/1, so CBool always gets a value.
            .ValueNotLoaded = Not CBool(dr("IsValueLoaded"))
            .RetrievedFromStorage = True
            ' A bit column's text is "True" or "False", and an empty result from NULL fails the
            ' compare, so only a true bit marks the row deleted.
            If (dr("IsDeleted").ToString.ValueOrEmpty = Boolean.TrueString) Then
                .IsDeleted = True
            Else
                .IsDeleted = False
            End If
        End With
        Return Instance
    End Function

    Private Shared Function StringMD5Hash(input As String) As String
        Using hasher = MD5.Create()
            Return Convert.ToBase64String(hasher.ComputeHash(Encoding.UTF8.GetBytes(input)).ToArray)
        End Using
    End Function

    ''' <summary>
    ''' Loads the app's root rows (LevelType 'R') and the rows for this app instance (LevelType
    ''' 'I'). When loadLargeValues is False, large values are left out and flagged as not loaded.
    ''' </summary>
    Public Shared Async Function LoadMetaStoreNodeInstances(topology As Topology, app As App, appInstance As AppInstanceInfo, loadLargeValues As Boolean) As Task(Of OperationResult(Of List(Of MetaStoreNodeInstance)))
        Try
            Dim instances As New List(Of MetaStoreNodeInstance)
            If (Not appInstance.DeploymentGroupID.HasValue) Then Return OperationResultModule.FailResult(Of List(Of MetaStoreNodeInstance))("App instancing is not deployment-group based")
            ' The ?. chain returns Nothing if the group is not found. The connection then has no
            ' connection string, OpenAsync throws, and the catch returns that exception.
            Dim connectionString = topology.DeploymentGroupByID(appInstance.DeploymentGroupID.Value)?.ESMRoot.ConnectionString
            Using conn As New SqlConnection(connectionString)
                Await conn.OpenAsync()
                Dim sql As String = String.Empty
                If (loadLargeValues) Then
                    ' Full rows, so every value is marked loaded.
                    sql = "SELECT 1 AS IsValueLoaded, * FROM SPApplicationMetaStoreNodeInstance WITH (NOLOCK) WHERE SPApplicationID=@SPApplicationID AND (LevelType='R' OR (LevelType='I' AND LevelSpecifier=@LevelSpecifier))"
                Else
                    ' A value over 512 bytes comes back as NULL with IsValueLoaded 0, which the
                    ' mapper turns into ValueNotLoaded True. For example, a 600-byte value is left
                    ' out, while one of exactly 512 bytes is returned in full.
                    sql = "SELECT InstanceID, InstanceType, SPApplicationMetaStoreNodeID, ParentSPApplicationMetaStoreNodeInstanceID, Ordinal, LevelType, LevelSpecifier, Tag, ValueKind, CASE WHEN DATALENGTH(ISNULL(SerializedValue,''))>512 THEN NULL Else SerializedValue END AS SerializedValue, CASE WHEN DATALENGTH(ISNULL(SerializedValue,''))>512 THEN 0 ELSE 1 END AS IsValueLoaded, DisplayValue, VersionKey, IsDeleted FROM SPApplicationMetaStoreNodeInstance WITH (NOLOCK) WHERE SPApplicationID=@SPApplicationID AND (LevelType='R' OR (LevelType='I' AND LevelSpecifier=@LevelSpecifier))"
                End If

                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.Add("@SPApplicationID", SqlDbType.UniqueIdentifier).Value = app.InstanceID
                    ' Instance-level rows keep the app instance ID as text in LevelSpecifier. Root
                    ' rows match on SPApplicationID alone and are shared by every instance of the
                    ' app.
                    cmd.Parameters.Add("@LevelSpecifier", SqlDbType.VarChar, 200).Value = appInstance.InstanceID.ToString()
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dr.ReadAsync
                            instances.Add(GetInstanceFromCurrentDataReaderRow(app, dr))
                        End While
                    End Using
                End Using
            End Using
            Return instances
        Catch ex As Exception
            Return ex
        End Try
    End Function

    ''' <summary>
    ''' Fetches one row by ID with its full value, whatever its size. Unlike the other methods it
    ''' does not check DeploymentGroupID.HasValue; a missing value throws on .Value and comes back
    ''' through the catch.
    ''' </summary>
    Public Shared Async Function LoadMetaStoreNodeInstance(topology As Topology, app As App, appInstance As AppInstanceInfo, nodeInstanceID As Guid) As Task(Of OperationResult(Of MetaStoreNodeInstance))
        Try
            Dim connectionString = topology.DeploymentGroupByID(appInstance.DeploymentGroupID.Value)?.ESMRoot.ConnectionString
            Using conn As New SqlConnection(connectionString)
                Await conn.OpenAsync()
                Dim sql As String = "SELECT 1 AS IsValueLoaded, * FROM SPApplicationMetaStoreNodeInstance WITH (NOLOCK) WHERE SPApplicationID=@SPApplicationID and InstanceID=@InstanceID"
                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.Add("@SPApplicationID", SqlDbType.UniqueIdentifier).Value = app.InstanceID
                    cmd.Parameters.Add("@InstanceID", SqlDbType.UniqueIdentifier).Value = nodeInstanceID
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If Await dr.ReadAsync Then
                            Return GetInstanceFromCurrentDataReaderRow(app, dr)
                        Else
                            ' A missing row is reported as a failed result with a message, not as
                            ' an exception.
                            Return New OperationResult(Of MetaStoreNodeInstance) With {.Status = ResultStatus.Failed, .StatusDetail = String.Format("Could not locate node with id {0}", nodeInstanceID.ToString)}
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return ex
        End Try
    End Function


    ''' <summary>
    ''' Deletes run after the saves and the app-instance upsert, all in one transaction, so either
    ''' everything is committed or nothing is.
    ''' </summary>
    Public Shared Async Function SaveAndDeleteInstances(topology As Topology, appInstance As AppInstanceInfo, instancesToSave As IEnumerable(Of MetaStoreNodeInstance), toDelete As List(Of Guid), Optional saveRootValues As Boolean = False) As Task(Of OperationResult(Of Boolean))
        Try
            If (Not appInstance.DeploymentGroupID.HasValue) Then Return OperationResultModule.FailResult(Of Boolean)("App instancing Is Not deployment-group based")
            Dim connectionString = topology.DeploymentGroupByID(appInstance.DeploymentGroupID.Value)?.ESMRoot.ConnectionString
            ' This sets VersionKey on the caller's objects before any database work, so the keys
            ' stay changed even if the save then fails. A 513-character value gets a hash; one of
            ' 512 characters or fewer, or an empty one, gets an empty key. instancesToSave is
            ' enumerated twice, so it must give back the same objects both times.
            For Each instance In instancesToSave
                If Not String.IsNullOrEmpty(instance.SerializedValue) Then
                    If (instance.SerializedValue.Length > 512) Then
                        instance.VersionKey = StringMD5Hash(instance.SerializedValue)
                    Else
                        instance.VersionKey = String.Empty
                    End If
                Else
                    instance.VersionKey = String.Empty
                End If
            Next
            Using conn As New SqlConnection(connectionString)
                Await conn.OpenAsync()
                ' Every command below is bound to this transaction, and none of it becomes
                ' permanent until the Commit at the end.
                Dim tx = conn.BeginTransaction()
                For Each instance In instancesToSave
                    Using cmd As New SqlCommand("ESM_SaveMetaStoreNodeInstance", conn, tx)
                        cmd.CommandType = CommandType.StoredProcedure
                        With cmd
                            ' Each procedure call may run for up to 900 seconds.
                            .CommandTimeout = 900
                            .Parameters.Add("@InstanceID", SqlDbType.UniqueIdentifier).Value = instance.InstanceID
                            .Parameters.Add("@SPApplicationID", SqlDbType.UniqueIdentifier).Value = instance.SPApplicationID
                            .Parameters.Add("@InstanceType", SqlDbType.Char, 1).Value = instance.InstanceType
                            ' The parent ID, node ID, binary value and version key parameters are
                            ' left out entirely when absent, rather than being sent.
                            If (instance.ParentSPApplicationMetaStoreNodeInstanceID <> Guid.Empty) Then .Parameters.Add("@ParentSPApplicationMetaStoreNodeInstanceID", SqlDbType.UniqueIdentifier).Value = instance.ParentSPApplicationMetaStoreNodeInstanceID
                            If instance.SPApplicationMetaStoreNodeID.HasValue Then .Parameters.Add("@SPApplicationMetaStoreNodeID", SqlDbType.UniqueIdentifier).Value = instance.SPApplicationMetaStoreNodeID.Value
                            .Parameters.Add("@Ordinal", SqlDbType.Int).Value = If(instance.Ordinal.HasValue, instance.Ordinal, New Integer?())
                            .Parameters.Add("@LevelType", SqlDbType.VarChar, 3).Value = instance.LevelType
                            .Parameters.Add("@LevelSpecifier", SqlDbType.VarChar, 200).Value = instance.LevelSpecifier
                            .Parameters.Add("@Tag", SqlDbType.VarChar, 200).Value = instance.Tag
                            .Parameters.Add("@ValueKind", SqlDbType.Char, 1).Value = instance.ValueKind
                            .Parameters.Add("@SerializedValue", SqlDbType.VarChar, -1).Value = instance.SerializedValue
                            .Parameters.Add("@DisplayValue", SqlDbType.VarChar, -1).Value = instance.DisplayValue
                            If instance.BinaryValue IsNot Nothing Then .Parameters.Add("@BinaryValue", SqlDbType.VarBinary, -1).Value = instance.BinaryValue
                            ' Only values longer than 512 characters carry a key, which matches
                            ' the bulk load leaving such values out.
                            If Not String.IsNullOrEmpty(instance.VersionKey) Then .Parameters.Add("@VersionKey", SqlDbType.VarChar, 64).Value = instance.VersionKey
                            .Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = If(instance.IsDeleted, 1, 0)
                        End With

                        Await cmd.ExecuteNonQueryAsync()
                    End Using
                Next

                ' Records the app instance and stamps its meta-store update time with the server's
                ' local time.
                Using cmd As New SqlCommand("ESM_UpsertSPApplicationInstance", conn, tx)
                    cmd.CommandType = CommandType.StoredProcedure
                    With cmd
                        .Parameters.Add("@InstanceID", SqlDbType.UniqueIdentifier).Value = appInstance.InstanceID
                        .Parameters.Add("@SPApplicationID", SqlDbType.UniqueIdentifier).Value = appInstance.AppID
                        .Parameters.Add("@SPAccountID", SqlDbType.UniqueIdentifier).Value = appInstance.SPAccountID
                        .Parameters.Add("@SPAccountNodeGroupID", SqlDbType.UniqueIdentifier).Value = appInstance.SPAccountNodeGroupID
                        .Parameters.Add("@SPAccountGroupID", SqlDbType.UniqueIdentifier).Value = appInstance.SPAccountGroupID
                        .Parameters.Add("@LexicalKey", SqlDbType.VarChar, 80).Value = appInstance.PublishableLexicalKey
                        .Parameters.Add("@MetaStoreUpdatedDateTime", SqlDbType.DateTime).Value = Date.Now
                    End With

                    Await cmd.ExecuteNonQueryAsync()
                End Using

                ' Each delete matches on InstanceID alone, with no SPApplicationID filter.
                For Each deletedInstance In toDelete
                    Using cmd As New SqlCommand("DELETE FROM SPApplicationMetaStoreNodeInstance WHERE InstanceID=@InstanceID", conn, tx)
                        cmd.Parameters.Add("@InstanceID", SqlDbType.UniqueIdentifier).Value = deletedInstance
                        Await cmd.ExecuteNonQueryAsync()
                    End Using
                Next

                ' If any step above throws, the code never reaches this Commit, and the catch
                ' returns the exception as the result.
                tx.Commit()
            End Using
            ' A successful save returns True, which becomes the Boolean result value.
            Return True
        Catch ex As Exception
            Return ex
        End Try
    End Function

End Class
