''' <summary>
''' Defines a form class whose body adds no members or event handlers.
''' </summary>
Public Class saveForm

End Class
