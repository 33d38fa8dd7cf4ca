Public Class CustomControl1
    ' Our new control inherits from the base System.Windows.Forms.Control class
    Inherits System.Windows.Forms.Control
    ''' <summary>
    ''' Draws nothing beyond what the base Control paints.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
End Class
