''' <summary>
''' Holds a flat, serializable copy of one meta store node instance, keeping each value in a private
''' field behind a plain get/set property that stores whatever it is given without checks. Every
''' property carries matching Json.NET and DataMember names of one or two letters, so both
''' serializers write the same short keys. The shared FromMetaStoreNodeInstance factory fills all
''' twelve properties from a MetaStoreNodeInstance in one object initializer, and the base type
''' CrossAppDomainObject is inherited unchanged.
''' </summary>
Public Class MetaStoreCachedNodeInstance
    Inherits CrossAppDomainObject
#Region "Members"
    Private _InstanceID As Guid

    Private _InstanceType As String

    Private _ParentSPApplicationMetaStoreNodeInstanceID As Guid

    ''' <summary>
    ''' Nullable, so an instance with no node reference keeps Nothing here instead of an empty Guid,
    ''' and the null survives serialization and copying.
    ''' </summary>
    Private _SPApplicationMetaStoreNodeID As Guid?

    ''' <summary>
    ''' Nullable, so an instance with no ordinal stays distinct from one whose ordinal is 0.
    ''' </summary>
    Private _Ordinal As Integer?

    Private _LevelType As String

    Private _LevelSpecifier As String

    Private _Tag As String

    Private _ValueKind As String

    Private _SerializedValue As String

    ''' <summary>
    ''' The getter hands out this same array rather than a copy, so a caller who changes its bytes
    ''' changes this instance too.
    ''' </summary>
    Private _BinaryValue As Byte()

    Private _VersionKey As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' The short key names in these attributes are what appears in serialized output. Renaming one,
    ''' or giving two properties the same key, would stop existing serialized data from mapping back
    ''' onto the right property.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty("I")>
    <System.Runtime.Serialization.DataMember(Name:="I")>
    Public Property InstanceID() As Guid
        Get
            Return _InstanceID
        End Get

        Set(value As Guid)
            _InstanceID = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("N")>
    <System.Runtime.Serialization.DataMember(Name:="N")>
    Public Property InstanceType() As String
        Get
            Return _InstanceType
        End Get

        Set(value As String)
            _InstanceType = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("P")>
    <System.Runtime.Serialization.DataMember(Name:="P")>
    Public Property ParentSPApplicationMetaStoreNodeInstanceID() As Guid
        Get
            Return _ParentSPApplicationMetaStoreNodeInstanceID
        End Get

        Set(value As Guid)
            _ParentSPApplicationMetaStoreNodeInstanceID = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("M")>
    <System.Runtime.Serialization.DataMember(Name:="M")>
    Public Property SPApplicationMetaStoreNodeID() As Guid?
        Get
            Return _SPApplicationMetaStoreNodeID
        End Get

        Set(value As Guid?)
            _SPApplicationMetaStoreNodeID = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("O")>
    <System.Runtime.Serialization.DataMember(Name:="O")>
    Public Property Ordinal() As Integer?
        Get
            Return _Ordinal
        End Get

        Set(value As Integer?)
            _Ordinal = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("L")>
    <System.Runtime.Serialization.DataMember(Name:="L")>
    Public Property LevelType() As String
        Get
            Return _LevelType
        End Get

        Set(value As String)
            _LevelType = value
        End Set
    End Property

    ''' <summary>
    ''' LS is the only two-letter key, chosen so that it does not clash with L on LevelType.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty("LS")>
    <System.Runtime.Serialization.DataMember(Name:="LS")>
    Public Property LevelSpecifier() As String
        Get
            Return _LevelSpecifier
        End Get

        Set(value As String)
            _LevelSpecifier = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("T")>
    <System.Runtime.Serialization.DataMember(Name:="T")>
    Public Property Tag() As String
        Get
            Return _Tag
        End Get

        Set(value As String)
            _Tag = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("K")>
    <System.Runtime.Serialization.DataMember(Name:="K")>
    Public Property ValueKind() As String
        Get
            Return _ValueKind
        End Get

        Set(value As String)
            _ValueKind = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("S")>
    <System.Runtime.Serialization.DataMember(Name:="S")>
    Public Property SerializedValue() As String
        Get
            Return _SerializedValue
        End Get

        Set(value As String)
            _SerializedValue = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("B")>
    <System.Runtime.Serialization.DataMember(Name:="B")>
    Public Property BinaryValue() As Byte()
        Get
            Return _BinaryValue
        End Get

        Set(value As Byte())
            _BinaryValue = value
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty("V")>
    <System.Runtime.Serialization.DataMember(Name:="V")>
    Public Property VersionKey() As String
        Get
            Return _VersionKey
        End Get

        Set(value As String)
            _VersionKey = value
        End Set
    End Property

#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Builds a new cached instance by reading each of the twelve properties off value and
    ''' assigning it to the property of the same name. The array in BinaryValue is assigned as a
    ''' reference, so the result shares whatever array value returns. A Nothing argument raises
    ''' NullReferenceException on the first property read, because nothing here checks for it.
    ''' </summary>
    Public Shared Function FromMetaStoreNodeInstance(value As MetaStoreNodeInstance) As MetaStoreCachedNodeInstance
        Return (
            New MetaStoreCachedNodeInstance() With {
                .InstanceID = value.InstanceID,
                .InstanceType = value.InstanceType,
                .ParentSPApplicationMetaStoreNodeInstanceID = value.ParentSPApplicationMetaStoreNodeInstanceID,
                .SPApplicationMetaStoreNodeID = value.SPApplicationMetaStoreNodeID,
                .Ordinal = value.Ordinal,
                .LevelType = value.LevelType,
                .LevelSpecifier = value.LevelSpecifier,
                .Tag = value.Tag,
                .ValueKind = value.ValueKind,
                .SerializedValue = value.SerializedValue,
                .BinaryValue = value.BinaryValue,
                .VersionKey = value.VersionKey
            }
            )
    End Function
#End Region

End Class
