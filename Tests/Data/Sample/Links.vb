Namespace Links

    Public Class Base
        '**
        ' Closes the base.
        Public Overridable Sub Close()
        End Sub
    End Class

    Public Class Runner
        Inherits Base
        Implements System.IDisposable

        Public Overrides Sub Close() Implements System.IDisposable.Dispose
        End Sub

        '**
        ' @same .Pong
        Public Sub Ping()
        End Sub

        '**
        ' @same .Ping
        Public Sub Pong()
        End Sub

        ' An ordinary note.
        Public Sub Noted()
        End Sub

        '**
        ' Links to a file.
        ' @see "notes.htm Notes
        Public Sub Linked()
        End Sub
    End Class

End Namespace
