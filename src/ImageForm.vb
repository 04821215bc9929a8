''' <summary>
''' Declares the ImageForm class, which adds no members here.
''' </summary>
Public Class ImageForm

End Class
