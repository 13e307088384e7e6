''' <summary>
''' Declares the view type; this declaration itself adds no members or behaviour.
''' </summary>
Public Class view

End Class
