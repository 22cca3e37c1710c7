Namespace Classes.Tools
''' <summary>Check-mark selection of a grid; xCNC100014 holds a field of it.</summary>
Public Class GridCheckMarksSelection
End Class
End Namespace
