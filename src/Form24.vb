''' <summary>
''' The examples of Form21's kinds, the same as Form14's.
''' </summary>
Public Class Form24
    Inherits Form14
End Class
