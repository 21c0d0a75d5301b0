' Stand-in for ZwCAD's Geometry (not ZwCAD itself): the point type the plug-in calls.
Namespace ZwSoft.ZwCAD.Geometry

    Public Structure Point3d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public ReadOnly Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
    End Structure

End Namespace
