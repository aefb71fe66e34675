''' <summary>
''' Code-behind for the designer-built user control; it holds no logic of its own.
''' </summary>
Public Class CustomTaskPane

End Class
