''' <summary>
''' An empty form class deriving directly from the Windows Forms Form.
''' </summary>
Public Class Form_pos
    Inherits System.Windows.Forms.Form

End Class
