''' <summary>
''' Declares the dialog class; this declaration adds no members or behaviour.
''' </summary>
Public Class fAddSourceDialog

End Class
