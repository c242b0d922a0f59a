''' <summary>
''' Label subclass whose paint override only calls the base painting.
''' </summary>
Public Class customLabel

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

    End Sub
End Class
