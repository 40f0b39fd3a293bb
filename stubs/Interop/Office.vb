' Stand-in for Office's command bars (Microsoft.Office.Core in office.dll), which no package
' registry serves. The host builds its menus and tool bars from these bars; the add-in adds its
' buttons to them. Only the members that are called.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    ''' <summary>
    ''' The host's bars, found by name.
    ''' </summary>
    Public Class CommandBars
        Implements IEnumerable

        Private ReadOnly bars As New ArrayList

        Public Function Add(ByVal name As String, ByVal id As Integer) As CommandBar
            Dim bar As New CommandBar(name, id)
            bars.Add(bar)
            Return bar
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As CommandBar
            Get
                For Each bar As CommandBar In bars
                    If bar.Name = name Then Return bar
                Next
                Throw New ArgumentException("No command bar named " & name)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public ReadOnly Name As String
        Public ReadOnly Id As Integer
        Public ReadOnly Controls As New CommandBarControls

        Public Sub New(ByVal name As String, ByVal id As Integer)
            Me.Name = name
            Me.Id = id
        End Sub

        ''' <summary>
        ''' The first control of the bar with the given type and id; Nothing when none fits.
        ''' </summary>
        Public Function FindControl(Optional ByVal type As Object = Nothing, Optional ByVal id As Object = Nothing, Optional ByVal tag As Object = Nothing, Optional ByVal visible As Object = Nothing, Optional ByVal recursive As Object = Nothing) As CommandBarControl
            For Each ctl As CommandBarControl In Controls
                If (id Is Nothing OrElse ctl.Id = CInt(id)) AndAlso (type Is Nothing OrElse ctl.Type = CInt(type)) Then Return ctl
            Next
            Return Nothing
        End Function
    End Class

    Public Class CommandBarControls
        Implements IEnumerable

        Private ReadOnly items As New ArrayList

        ''' <summary>
        ''' Adds a control at the end, or before the 1-based position Before.
        ''' </summary>
        Public Function Add(Optional ByVal type As Object = Nothing, Optional ByVal id As Object = Nothing, Optional ByVal parameter As Object = Nothing, Optional ByVal before As Object = Nothing, Optional ByVal temporary As Object = Nothing) As CommandBarControl
            Dim ctl As CommandBarControl
            If Not type Is Nothing AndAlso CInt(type) = MsoControlType.msoControlPopup Then
                ctl = New CommandBarPopup
            Else
                ctl = New CommandBarControl
            End If
            If Not id Is Nothing Then ctl.Id = CInt(id)
            ctl.owner = Me
            If before Is Nothing OrElse CInt(before) < 1 OrElse CInt(before) > items.Count Then
                items.Add(ctl)
            Else
                items.Insert(CInt(before) - 1, ctl)
            End If
            RaiseEvent Changed()
            Return ctl
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return items.Count
            End Get
        End Property

        Friend Sub Remove(ByVal ctl As CommandBarControl)
            items.Remove(ctl)
            RaiseEvent Changed()
        End Sub

        ''' <summary>
        ''' Raised when a control is added or deleted, so that the host draws the bar again.
        ''' </summary>
        Public Event Changed()

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Public Caption As String = ""
        Public TooltipText As String = ""
        Public Style As MsoButtonStyle = MsoButtonStyle.msoButtonAutomatic
        Public Id As Integer = 1
        Public Face As Image
        Friend owner As CommandBarControls

        Public Overridable ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlButton
            End Get
        End Property

        Public Sub Delete()
            owner.Remove(Me)
        End Sub

        ''' <summary>
        ''' Takes the button face from the bitmap on the clipboard.
        ''' </summary>
        Public Sub PasteFace()
            Dim data As IDataObject = Clipboard.GetDataObject()
            If Not data Is Nothing AndAlso data.GetDataPresent(DataFormats.Dib) Then
                Face = New Bitmap(CType(data.GetData(DataFormats.Dib), Image))
            End If
        End Sub

        ''' <summary>
        ''' Puts the button face on the clipboard as a bitmap.
        ''' </summary>
        Public Sub CopyFace()
            Clipboard.SetDataObject(New DataObject(DataFormats.Dib, Face))
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl

        Public ReadOnly Controls As New CommandBarControls

        Public Overrides ReadOnly Property Type() As MsoControlType
            Get
                Return MsoControlType.msoControlPopup
            End Get
        End Property
    End Class

End Namespace
