''' <summary>
''' Used to disable Item removal optimization by the VB compiler. Items flagged as Preserve and not 
''' used within the source of the project WILL be removed from the project.
''' </summary>
''' <remarks></remarks>
<AttributeUsage(
    AttributeTargets.Assembly Or
    AttributeTargets.Class Or
    AttributeTargets.Constructor Or
    AttributeTargets.Delegate Or
    AttributeTargets.Enum Or
    AttributeTargets.Event Or
    AttributeTargets.Field Or
    AttributeTargets.Interface Or
    AttributeTargets.Method Or
    AttributeTargets.Property Or
    AttributeTargets.Struct
)>
Public Class PreserveAttribute : Inherits Attribute

    ''' <summary>
    ''' These are public fields, so they can be set by name where the attribute is applied, for
    ''' example &lt;Preserve(AllMembers:=True)&gt;.
    ''' </summary>
    Public Conditional As Boolean
    Public AllMembers As Boolean

End Class
