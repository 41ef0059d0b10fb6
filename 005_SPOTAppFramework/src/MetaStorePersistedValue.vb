' Holds one stored metastore value per level and turns a set of them into one readable summary.
' AllValuesAsString orders the values by Level and prefixes each with a label for its level taken
' from the Topology, such as an instance key, host abbreviation or host group name. It then
' appends text for its Kind and joins the entries with " | ". Script texts are collected along the
' way and hashed with StringMD5Hash, and AllValuesAsStringResult compares both the text and that
' hash.
Imports System.Runtime.Serialization

''' <summary>
''' The data member names are short keys (L, LS, K, V, D, T, S) that every serialized payload must
''' use.
''' </summary>
Public Class MetaStorePersistedValue
  Inherits CrossAppDomainObject

  ''' <summary>
  ''' The level of this definition.
  ''' </summary>
  <DataMember(Name:="L")> Public Property Level As ValueLevel
  ''' <summary>
  ''' This is the level of match. 
  ''' </summary>
  <DataMember(Name:="LS")> Public Property LevelSpecifier As String

  <DataMember(Name:="K")> Public Property Kind As ValueKind
  ''' <summary>
  ''' For Script values this holds the script text that AllValuesAsString feeds into the hash.
  ''' </summary>
  <DataMember(Name:="V")> Public Property SerializedValue As String

  ''' <summary>
  ''' This is not stored on the server. Can be used by the client to cache a readable description of the value
  ''' </summary>
  <DataMember(Name:="D")> Public Property DisplayValue As String

  <DataMember(Name:="T")> Public Property Tag As String

  <DataMember(Name:="S")> Public Property IsValueLoaded As Boolean

End Class

Module PersistedValueExtensions
  ' This is declared public to support unit test usage. Its not part of the interface.
  <Runtime.CompilerServices.Extension()>
  Public Function AllValuesAsString(target As IEnumerable(Of MetaStorePersistedValue), t As Topology) As AllValuesAsStringResult
    ' A missing topology or value set gives "<Not Set>". An empty set gives an empty DisplayString
    ' and no hash.
    If t Is Nothing OrElse target Is Nothing Then
      Return New AllValuesAsStringResult() With {.DisplayString = "<Not Set>"}
    End If
    Dim Sep As String = String.Empty
    Dim sb As New Text.StringBuilder
    Dim scripts As Text.StringBuilder = Nothing
    For Each mspv In target.OrderBy(Function(z) z.Level)
      Select Case mspv.Level
        Case ValueLevel.AppInstance
          ' "*" marks the default for all instances. Otherwise the specifier is read as a GUID and
          ' matched against the instances of every app. The first match's key is shown, and
          ' FoundName exits both loops; with no match, the raw specifier is shown.
          If mspv.LevelSpecifier.ValueOrEmpty = "*" Then
            sb.Append($"{Sep}<AppInstance Default>")
          Else
            Dim FoundName As Boolean = False
            sb.Append(Sep)
            For Each AppItem In t.Apps
              For Each Inst In AppItem.Value.Instances.Values.Where(Function(z) z.InstanceID = Guid.Parse(mspv.LevelSpecifier))
                sb.Append(Inst.Key)
                FoundName = True
                Exit For
              Next
              If FoundName Then Exit For
            Next
            If Not FoundName Then
              sb.Append(mspv.LevelSpecifier)
            End If
          End If
          sb.Append("=")
        Case ValueLevel.Host
          sb.Append(Sep)
          ' A host default shows "<Host Default>=", a known host shows its abbreviation, an
          ' unknown GUID shows itself, and an empty specifier shows "<missing>".
          If mspv.LevelSpecifier = "*" Then
            sb.Append("<Host Default>")
          ElseIf mspv.LevelSpecifier <> String.Empty Then
            Dim hostinfo = t.Hosts.Values.FirstOrDefault(Function(y) y.ID = Guid.Parse(mspv.LevelSpecifier))
            sb.Append(If(hostinfo IsNot Nothing, hostinfo.Abbreviation, mspv.LevelSpecifier))
          Else
            sb.Append("<missing>")
          End If
          sb.Append("=")
        Case ValueLevel.HostGroup
          ' Host-group labels are bracketed, for example "[Web]=".
          sb.Append($"{Sep}[")
          If mspv.LevelSpecifier = "*" Then
            sb.Append("<Host Group Default>")
          ElseIf mspv.LevelSpecifier <> String.Empty Then
            Dim hgi = t.HostGroups.Values.FirstOrDefault(Function(y) y.ID = Guid.Parse(mspv.LevelSpecifier))
            sb.Append(If(hgi IsNot Nothing, hgi.Name, mspv.LevelSpecifier))
          Else
            sb.Append("<missing>")
          End If
          sb.Append("]=")
        ' Root, App and AppVersion entries get no label, so only their value text appears.
        Case ValueLevel.Root
          ' Do nothing
        Case ValueLevel.App
          ' Do nothing
        Case ValueLevel.AppVersion
          ' Do nothing
      End Select

      Select Case mspv.Kind
        Case ValueKind.SpecifiedValue
          sb.Append(mspv.DisplayValue.ValueOrEmpty)
        Case ValueKind.Empty
          sb.Append("<Not Set>")
        Case ValueKind.UseRoot
          sb.Append("<Use Default>")
        Case ValueKind.Script
          If scripts Is Nothing Then scripts = New Text.StringBuilder
          ' Script texts are joined with no separator in level order. A change to any script, or
          ' to their order, changes the hash even when the display text stays the same.
          scripts.Append(mspv.SerializedValue)
          sb.Append(If(mspv.DisplayValue.IsNotEmpty, mspv.DisplayValue.ValueOrEmpty, "<Script>"))
      End Select
      ' The separator comes into effect after the first entry, so only later entries are preceded
      ' by " | ".
      If Sep = String.Empty Then Sep = " | "
    Next
    Return New AllValuesAsStringResult() With {
        .DisplayString = sb.ToString,
        .ScriptsHash = If(scripts Is Nothing, Nothing, StringMD5Hash(scripts.ToString))
    }
  End Function


  ''' <summary>
  ''' The Base64 of the MD5 of the UTF-8 bytes, 24 characters, the same key the ESM root storage
  ''' provider writes as VersionKey.
  ''' </summary>
  Private Function StringMD5Hash(input As String) As String
    Using hasher = Security.Cryptography.MD5.Create()
      Return Convert.ToBase64String(hasher.ComputeHash(Text.Encoding.UTF8.GetBytes(input)))
    End Using
  End Function

  Friend Structure AllValuesAsStringResult
    Public ScriptsHash As String
    Public DisplayString As String
    ''' <summary>
    ''' Two results are equal only when both the display string and the scripts hash match.
    ''' </summary>
    Public Shared Operator =(ByVal value1 As AllValuesAsStringResult,
                             ByVal value2 As AllValuesAsStringResult) As Boolean
      Return value1.ScriptsHash = value2.ScriptsHash AndAlso value1.DisplayString = value2.DisplayString
    End Operator

    Public Shared Operator <>(ByVal value1 As AllValuesAsStringResult,
                              ByVal value2 As AllValuesAsStringResult) As Boolean
      Return Not value1 = value2
    End Operator
  End Structure

End Module
