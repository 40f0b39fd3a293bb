' Part of VSHost, the stand-in for Visual Studio .NET. A text document of the editor and the points
' in it (EnvDTE's Document, TextDocument, TextPoint, EditPoint, VirtualPoint and TextSelection).
Imports System.Text.RegularExpressions
Imports EnvDTE

''' <summary>
''' An open source file. Its text keeps line ends as single line feeds, so that every line end
''' counts as one character, as in Visual Studio's offsets; the file keeps its own line ends.
''' </summary>
Public Class HostDocument
    Inherits StandIn

    Friend text As String
    Friend version As Integer
    Private ReadOnly path As String
    Private ReadOnly newline As String
    Private ReadOnly points As New List(Of WeakReference)
    Private starts As List(Of Integer)
    Private startsVersion As Integer = -1
    Friend ReadOnly item As HostProjectItem
    Public ReadOnly Selection As HostSelection

    ''' <summary>
    ''' Raised after every change of the text, so that the code window shows it.
    ''' </summary>
    Public Event Changed()

    Public Sub New(ByVal item As HostProjectItem, ByVal path As String)
        Me.item = item
        Me.path = path
        Dim content As String = IO.File.ReadAllText(path)
        newline = If(content.Contains(vbCrLf), vbCrLf, vbLf)
        text = content.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        Selection = New HostSelection(Me)
    End Sub

    Public ReadOnly Property ProjectItem() As HostProjectItem
        Get
            Return item
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return item.FullName
        End Get
    End Property

    ''' <summary>
    ''' A point that moves with the edits before it.
    ''' </summary>
    Friend Function pointAt(ByVal offset As Integer) As HostPoint
        Dim p As New HostPoint(Me, offset)
        points.Add(New WeakReference(p))
        Return p
    End Function

    Friend Sub replace(ByVal start As Integer, ByVal length As Integer, ByVal inserted As String)
        text = text.Substring(0, start) & inserted & text.Substring(start + length)
        Dim shift As Integer = inserted.Length - length
        points.RemoveAll(Function(w) Not w.IsAlive)
        For Each w As WeakReference In points
            Dim p As HostPoint = CType(w.Target, HostPoint)
            If p Is Nothing Then Continue For
            ' A point at the place of an insertion stays before the new text.
            If p.offset > start + length OrElse length > 0 AndAlso p.offset = start + length Then
                p.offset += shift
            ElseIf p.offset > start Then
                p.offset = start
            End If
        Next
        version += 1
        IO.File.WriteAllText(path, text.Replace(vbLf, newline))
        RaiseEvent Changed()
    End Sub

    ''' <summary>
    ''' The offsets at which the lines begin, counted again after an edit.
    ''' </summary>
    Private Function lineStarts() As List(Of Integer)
        If startsVersion <> version Then
            starts = New List(Of Integer) From {0}
            For i As Integer = 0 To text.Length - 1
                If text(i) = vbLf Then starts.Add(i + 1)
            Next
            startsVersion = version
        End If
        Return starts
    End Function

    Friend Function lineStart(ByVal line As Integer) As Integer
        Dim s As List(Of Integer) = lineStarts()
        If line > s.Count Then Return text.Length
        Return s(Math.Max(1, line) - 1)
    End Function

    Friend Function lineEnd(ByVal offset As Integer) As Integer
        Dim n As Integer = text.IndexOf(vbLf, offset)
        Return If(n < 0, text.Length, n)
    End Function

    Friend Function lineOf(ByVal offset As Integer) As Integer
        Dim i As Integer = lineStarts().BinarySearch(Math.Max(0, Math.Min(offset, text.Length)))
        Return If(i >= 0, i + 1, Not i)
    End Function

    ''' <summary>
    ''' Text as the editor hands it out, with CR LF line ends.
    ''' </summary>
    Friend Function slice(ByVal a As Integer, ByVal b As Integer) As String
        Return text.Substring(Math.Min(a, b), Math.Abs(b - a)).Replace(vbLf, vbCrLf)
    End Function
End Class

''' <summary>
''' A position in a document: a TextPoint, EditPoint or VirtualPoint.
''' </summary>
Public Class HostPoint
    Inherits StandIn

    Friend offset As Integer
    Private ReadOnly doc As HostDocument

    Friend Sub New(ByVal doc As HostDocument, ByVal offset As Integer)
        Me.doc = doc
        Me.offset = offset
    End Sub

    Public ReadOnly Property DTE() As HostDTE
        Get
            Return doc.item.ContainingProject.DTE
        End Get
    End Property

    Public ReadOnly Property Parent() As HostDocument
        Get
            Return doc
        End Get
    End Property

    Public ReadOnly Property AbsoluteCharOffset() As Integer
        Get
            Return offset + 1
        End Get
    End Property

    Public ReadOnly Property Line() As Integer
        Get
            Return doc.lineOf(offset)
        End Get
    End Property

    Public ReadOnly Property LineCharOffset() As Integer
        Get
            Return offset - doc.lineStart(Line) + 1
        End Get
    End Property

    Public ReadOnly Property AtEndOfDocument() As Boolean
        Get
            Return offset >= doc.text.Length
        End Get
    End Property

    Public ReadOnly Property AtStartOfLine() As Boolean
        Get
            Return LineCharOffset = 1
        End Get
    End Property

    Public Function CreateEditPoint() As HostPoint
        Return doc.pointAt(offset)
    End Function

    Public Sub MoveToAbsoluteOffset(ByVal absolute As Integer)
        offset = Math.Max(0, Math.Min(absolute - 1, doc.text.Length))
    End Sub

    Public Sub MoveToLineAndOffset(ByVal lineNumber As Integer, ByVal charOffset As Integer)
        Dim start As Integer = doc.lineStart(Math.Max(1, lineNumber))
        offset = Math.Min(start + Math.Max(charOffset, 1) - 1, doc.lineEnd(start))
    End Sub

    Public Sub MoveToPoint(ByVal point As HostPoint)
        offset = point.offset
    End Sub

    Public Sub LineUp(Optional ByVal count As Integer = 1)
        MoveToLineAndOffset(Math.Max(1, Line - count), LineCharOffset)
    End Sub

    Public Sub LineDown(Optional ByVal count As Integer = 1)
        MoveToLineAndOffset(Math.Min(doc.lineOf(doc.text.Length), Line + count), LineCharOffset)
    End Sub

    Public Sub StartOfLine()
        offset = doc.lineStart(Line)
    End Sub

    Public Sub EndOfLine()
        offset = doc.lineEnd(offset)
    End Sub

    Public Sub StartOfDocument()
        offset = 0
    End Sub

    Public Sub EndOfDocument()
        offset = doc.text.Length
    End Sub

    Public Sub CharLeft(Optional ByVal count As Integer = 1)
        offset = Math.Max(0, offset - count)
    End Sub

    Public Sub CharRight(Optional ByVal count As Integer = 1)
        offset = Math.Min(doc.text.Length, offset + count)
    End Sub

    Public Function LessThan(ByVal point As HostPoint) As Boolean
        Return offset < point.offset
    End Function

    Public Function GreaterThan(ByVal point As HostPoint) As Boolean
        Return offset > point.offset
    End Function

    Public Function EqualTo(ByVal point As HostPoint) As Boolean
        Return offset = point.offset
    End Function

    ''' <summary>
    ''' The other end of a range given as a point or as a count of characters.
    ''' </summary>
    Private Function otherEnd(ByVal pointOrCount As Object) As Integer
        If TypeOf pointOrCount Is HostPoint Then Return CType(pointOrCount, HostPoint).offset
        Return Math.Max(0, Math.Min(doc.text.Length, offset + CInt(pointOrCount)))
    End Function

    Public Function GetText(ByVal pointOrCount As Object) As String
        Return doc.slice(offset, otherEnd(pointOrCount))
    End Function

    ''' <summary>
    ''' The lines from start up to, not including, exclusiveEnd.
    ''' </summary>
    Public Function GetLines(ByVal start As Integer, ByVal exclusiveEnd As Integer) As String
        Dim a As Integer = doc.lineStart(start)
        Dim b As Integer = doc.lineStart(exclusiveEnd)
        If b > a AndAlso b <= doc.text.Length AndAlso doc.text(b - 1) = vbLf Then b -= 1
        Return doc.slice(a, b)
    End Function

    ''' <summary>
    ''' Inserts the text here and moves this point behind it.
    ''' </summary>
    Public Sub Insert(ByVal text As String)
        Dim t As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        Dim at As Integer = offset
        doc.replace(at, 0, t)
        offset = at + t.Length
    End Sub

    Public Sub Delete(ByVal pointOrCount As Object)
        Dim other As Integer = otherEnd(pointOrCount)
        doc.replace(Math.Min(offset, other), Math.Abs(other - offset), "")
    End Sub

    ''' <summary>
    ''' Indents the lines from this point's line to the other point's line like the first of
    ''' them, as the editor does for a block typed in front of a statement.
    ''' </summary>
    Public Sub SmartFormat(ByVal point As HostPoint)
        Dim first As Integer = Math.Min(Line, point.Line)
        Dim firstStart As Integer = doc.lineStart(first)
        Dim indent As String = doc.text.Substring(firstStart, doc.lineEnd(firstStart) - firstStart)
        indent = indent.Substring(0, indent.Length - indent.TrimStart(" "c, vbTab).Length)
        For l As Integer = first + 1 To Math.Max(Line, point.Line)
            Dim start As Integer = doc.lineStart(l)
            Dim content As String = doc.text.Substring(start, doc.lineEnd(start) - start)
            doc.replace(start, content.Length - content.TrimStart(" "c, vbTab).Length, indent)
        Next
    End Sub

    Public Function TryToShow(Optional ByVal how As vsPaneShowHow = vsPaneShowHow.vsPaneShowCentered, Optional ByVal pointOrCount As Object = Nothing) As Boolean
        doc.Selection.moveTo(offset, offset)
        Return True
    End Function

    ''' <summary>
    ''' Searches with Visual Studio's regular expressions (":Wh" is a blank), forward or
    ''' backwards from here; on a find this point moves to the start of the match and endPoint to
    ''' its end.
    ''' </summary>
    Public Function FindPattern(ByVal pattern As String, ByVal options As Integer, ByRef endPoint As HostPoint, ByRef tags As Object) As Boolean
        Dim backwards As Boolean = (options And vsFindOptions.vsFindOptionsBackwards) <> 0
        Dim expression As String = pattern
        If (options And vsFindOptions.vsFindOptionsRegularExpression) <> 0 Then
            expression = pattern.Replace(":Wh", "[ \t]").Replace("\:", ":")
        Else
            expression = Regex.Escape(pattern)
        End If
        Dim re As New Regex(expression, RegexOptions.Multiline Or If(backwards, RegexOptions.RightToLeft, RegexOptions.None) Or If((options And vsFindOptions.vsFindOptionsMatchCase) <> 0, RegexOptions.None, RegexOptions.IgnoreCase))
        Dim m As Match = If(backwards, re.Match(doc.text, 0, offset), re.Match(doc.text, offset))
        If Not m.Success Then Return False
        offset = m.Index
        If endPoint Is Nothing Then endPoint = doc.pointAt(0)
        endPoint.offset = m.Index + m.Length
        Return True
    End Function

    ''' <summary>
    ''' The innermost code element of the given kind around this point; Nothing when there is none.
    ''' </summary>
    Public ReadOnly Property CodeElement(ByVal scope As vsCMElement) As HostCodeElement
        Get
            Return HostCodeElement.findAt(doc.item.FileCodeModel.CodeElements, offset, scope)
        End Get
    End Property
End Class

''' <summary>
''' The caret and the selection of the code window.
''' </summary>
Public Class HostSelection
    Inherits StandIn

    Private ReadOnly doc As HostDocument
    Friend anchor As Integer
    Public ReadOnly ActivePoint As HostPoint

    ''' <summary>
    ''' Raised when the add-in moves the caret or the selection.
    ''' </summary>
    Public Event Moved()

    Friend Sub New(ByVal doc As HostDocument)
        Me.doc = doc
        ActivePoint = doc.pointAt(0)
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return doc.slice(anchor, ActivePoint.offset)
        End Get
    End Property

    Public ReadOnly Property AnchorPoint() As HostPoint
        Get
            Return doc.pointAt(anchor)
        End Get
    End Property

    Public Sub MoveToLineAndOffset(ByVal line As Integer, ByVal offset As Integer, Optional ByVal extend As Boolean = False)
        Dim anchorOffset As Integer = anchor
        ActivePoint.MoveToLineAndOffset(line, offset)
        moveTo(If(extend, anchorOffset, ActivePoint.offset), ActivePoint.offset)
    End Sub

    ''' <summary>
    ''' Selects from anchor to active; the code window calls this when the user moves the caret.
    ''' </summary>
    Public Sub moveTo(ByVal anchorOffset As Integer, ByVal activeOffset As Integer)
        anchor = anchorOffset
        ActivePoint.offset = activeOffset
        RaiseEvent Moved()
    End Sub
End Class
