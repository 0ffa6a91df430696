''' <summary>
''' 文-② 文字4つの加減算（通し出題）: the same kinds as Form11.
''' </summary>
Public Class Form21
    Inherits Form11
End Class
