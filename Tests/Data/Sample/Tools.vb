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

        ''' <summary>Multiplies two numbers.</summary>
        ''' <param name="a">The first factor.</param>
        ''' <param name="b">The second factor.</param>
        ''' <returns>The product.</returns>
        ''' <remarks>Only whole numbers.</remarks>
        ''' <example>Multiply(2, 3) gives 6.</example>
        ''' <seealso cref=".Add"/>
        Public Function Multiply(ByVal a As Integer, ByVal b As Integer) As Integer
            Return a * b ' a < b & c
        End Function

    End Module

End Namespace
