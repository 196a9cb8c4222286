''' <summary>
''' Application class for the WPF program, with no members of its own.
''' </summary>
Public Class Application

End Class
