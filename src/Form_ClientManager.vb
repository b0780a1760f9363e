''' <summary>
''' Form class that defines no members or event handlers of its own here.
''' </summary>
Public Class Form_ClientManager

End Class
