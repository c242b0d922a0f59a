''' <summary>
''' Code-behind for a user control that adds no code of its own.
''' </summary>
Public Class customLabelUC

End Class
