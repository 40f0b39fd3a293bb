''' <summary>
''' Adds no members of its own, so all its behaviour comes from Wrapper.
''' </summary>
Public Class Sattribute
    Inherits Wrapper

End Class
