Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.GraphicsInterface

''' <summary>
''' Asks for the point where the result table goes. On a picked point VRATI_TOCKU_ISKOPA holds it
''' and IDENTIFIKATOR_ISKOP becomes 1; on a cancel both stay as they were.
''' </summary>
Public Class ISkop_DrawJig
    Inherits DrawJig

    Private tocka As Point3d

    Public Sub StartJig()
        Dim ed As Editor = ZwSoft.ZwCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        If ed.Drag(Me).Status = PromptStatus.OK Then
            VRATI_TOCKU_ISKOPA = tocka
            IDENTIFIKATOR_ISKOP = 1
        End If
    End Sub

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim rezultat As PromptPointResult = prompts.AcquirePoint(New JigPromptPointOptions(vbLf & "Točka umetanja tablice: "))
        If rezultat.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        tocka = rezultat.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Return True
    End Function

End Class
