' Stand-in for ZwCAD's ApplicationServices (not ZwCAD itself): the open document, its drawing and its editor.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput

Namespace ZwSoft.ZwCAD.ApplicationServices

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Sub New(db As Database)
            Database = db
            Editor = New Editor(Me)
        End Sub
    End Class

    Public Class DocumentCollection
        ''' <summary>The document the plug-in works on; the host or a test sets it.</summary>
        Public Property MdiActiveDocument As Document
    End Class

End Namespace

Namespace ZwSoft.ZwCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

End Namespace
