''' <summary>
''' An empty form class: it adds no members, handlers or behavior.
''' </summary>
Public Class ProgressFormX

End Class
