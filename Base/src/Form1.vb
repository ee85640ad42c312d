''' <summary>
''' Declares Form1 with no members, fields or event handlers of its own.
''' </summary>
Public Class Form1

End Class
