' Stand-in for ZwCAD's Runtime (not ZwCAD itself): the attribute that names a command of a plug-in.
Namespace ZwSoft.ZwCAD.Runtime

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace
