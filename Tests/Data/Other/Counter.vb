'**
' Counts things.
Public Class Counter
    '**
    ' Adds one.
    ' @return The new count.
    Public Function Increment() As Integer
        Return 1
    End Function
End Class
