' Carries the build date of an assembly; the program's own entry in the component list ("Me")
' shows it as the installed version.
<AttributeUsage(AttributeTargets.Assembly)>
Public NotInheritable Class AssemblyDateAttribute
    Inherits Attribute

    Public ReadOnly Property FileDate As String

    Public Sub New(fileDate As String)
        Me.FileDate = fileDate
    End Sub
End Class
