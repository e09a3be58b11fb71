''' <summary>
''' Declares the class with an empty body: no fields, methods or handlers.
''' </summary>
Public Class frmUnicodeGaiji

End Class
