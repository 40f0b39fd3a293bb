Namespace Helpers

    '**
    ' Small helpers.
    Public Module Tools

        '**
        ' Adds two numbers.
        ' @param a The first number.
        ' @param b The second number.
        ' @return The sum.
        Public Function Add(ByVal a As Integer, ByVal b As Integer) As Integer
            Return a + b
        End Function

        Public Sub Reset()
        End Sub

    End Module

End Namespace
