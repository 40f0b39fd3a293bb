Namespace Geometry

    ''' <summary>
    ''' Something that can be drawn.
    ''' </summary>
    Public Interface IShape
        Function Area() As Double
    End Interface

    Public Enum Colour
        Red
        Green
    End Enum

    '**
    ' A circle of a given radius.
    ' @rem Circles are round.
    Public Class Circle
        Implements IShape

        Private mRadius As Double

        '**
        ' Grows the circle.
        ' @param factor How many times larger.
        ' @return The new radius.
        ' @see .Area
        ' @example Grow(2) doubles the radius.
        Public Function Grow(ByVal factor As Double) As Double
            mRadius = mRadius * factor
            Return mRadius
        End Function

        ''' <summary>
        ''' The radius of the circle.
        ''' </summary>
        Public Property Radius() As Double
            Get
                Return mRadius
            End Get
            Set(ByVal Value As Double)
                mRadius = Value
            End Set
        End Property

        '**
        ' Raised when the circle was moved.
        Public Event Moved(ByVal x As Integer, ByVal y As Integer)

        Public Function Area() As Double Implements IShape.Area
            Return Math.PI * mRadius * mRadius
        End Function
    End Class

End Namespace
