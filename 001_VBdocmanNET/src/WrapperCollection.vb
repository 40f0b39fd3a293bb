#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System
Imports System.Collections


#End Region

''' -----------------------------------------------------------------------------
''' Project	 : VBdocmanNET
''' Class	 : Collection.WrapperCollection
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Class for keeping various collections of members.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class WrapperCollection

#Region " Private Members "

    ''' <summary>
    ''' Slot 0 is never used, so items live at indexes 1 to Count and the first added item is at
    ''' index 1.
    ''' </summary>
    Private values(1) As Wrapper
    Private keys(1) As String
    ''' <summary>
    ''' This is the next free slot, so Count is always currentPosition - 1.
    ''' </summary>
    Private currentPosition As Integer = 1
    ''' <summary>
    ''' This is the highest usable index, not the array length; the arrays hold bufferLength + 1
    ''' elements.
    ''' </summary>
    Private bufferLength As Integer = 1

#End Region

#Region " Constructors "

    Sub New()
        Try
            ReDim values(500)
            ReDim keys(500)
            bufferLength = 500
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns the number of elements in the collection.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' Removed items leave their slots in place, so Count does not drop when Remove is
            ' called.
            Return (currentPosition - 1)
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Increases the array size with 500 if more space is needed
    ''' </summary>
    Private Sub ensureBufferLength()
        Try
            ' For example, after 500 items currentPosition is 501, so both arrays grow to
            ' upper bound 1000 and indexes 501 to 1000 become usable.
            If currentPosition > bufferLength Then
                ' Both arrays must grow together so that keys(i) always belongs to values(i).
                ReDim Preserve values(bufferLength + 500)
                ReDim Preserve keys(bufferLength + 500)
                bufferLength += 500
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new item to the collection.
    ''' </summary>
    ''' <param name="item">Item to be added</param>
    Public Sub Add(ByVal item As Wrapper)
        Try
            ensureBufferLength()

            values(currentPosition) = item
            ' The slot is cleared so that a key left by an earlier item cannot stay attached
            ' to this one.
            keys(currentPosition) = Nothing

            currentPosition += 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new item to the collection identified by a key.
    ''' </summary>
    ''' <param name="item">Item to be added</param>
    ''' <param name="key">Unique identifier of the item.</param>
    Public Sub Add(ByVal item As Wrapper, ByVal key As String)
        Try
            ' A duplicate key raises an error that reaches the caller; the item is not added.
            If getIndexOfKey(key) <> -1 Then
                Throw New ArgumentException("Key " + key + " already exists in the collection.")
            End If

            ensureBufferLength()

            values(currentPosition) = item
            keys(currentPosition) = key

            currentPosition += 1
        Catch ex As ArgumentException
            Throw
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes item from the specified index.
    ''' </summary>
    ''' <param name="index">Index of the item to be removed</param>
    Public Sub Remove(ByVal index As Integer)
        Try
            ' The slot is emptied rather than removed, so the indexes of later items stay the
            ' same and enumeration yields Nothing here.
            values(index) = Nothing
            keys(index) = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes item identified by the specified key.
    ''' </summary>
    ''' <param name="key">Key of the item to be removed</param>
    Public Sub Remove(ByVal key As String)
        Try
            ' If the key is not found, the index is -1 and the failing array access is
            ' swallowed, so nothing is removed.
            Dim index As Integer = getIndexOfKey(key)

            values(index) = Nothing
            keys(index) = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the item identified by the given key.
    ''' </summary>
    ''' <param name="key">Unique identifier of the item in the collection</param>
    ''' <returns>The index of the item or -1 if there's no item with the given key</returns>
    Private Function getIndexOfKey(ByVal key As String) As Integer
        Dim index As Integer
        Try
            index = -1

            For x As Integer = 1 To currentPosition - 1
                ' String.Equals tells Nothing from an empty string, so an empty key does not match
                ' a slot without a key.
                If String.Equals(keys(x), key) Then
                    index = x
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Return index
    End Function

    ''' <summary>
    ''' An index based array like accessor
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Wrapper
        Get
            ' An index outside the arrays is not caught here and reaches the caller.
            Item = values(index)
        End Get
    End Property

    ''' <summary>
    ''' A key based accessor
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As String) As Wrapper
        Get
            Dim index As Integer = getIndexOfKey(key)

            If index = -1 Then
                Throw New IndexOutOfRangeException("Item with specified key doesn't exist")
            End If

            Item = values(index)
        End Get
    End Property

    ''' <summary>
    ''' Gets an enumerator for on demand iterating through items in this collection.
    ''' </summary>
    ''' <returns>The enumerator</returns>
    Public Function getEnumerator() As IEnumerator
        ' The enumerator keeps this array and count, so items added later are not seen, and a
        ' later resize leaves it on the old array.
        Return New ColEnumerator(values, currentPosition - 1)
    End Function

#End Region

#Region " ColEnumerator Class "

    ''' -----------------------------------------------------------------------------
    ''' Project	 : VBdocmanNET
    ''' Class	 : Collection.WrapperCollection.ColEnumerator
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Class for iterating through collection items.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Class ColEnumerator
        Implements IEnumerator

#Region " Private Members "

        Private items() As Wrapper
        Private lastPosition As Integer = 0
        Private cursor As Integer = 0

#End Region

#Region " Constructors "

        Sub New(ByVal arr() As Wrapper, ByVal lastpos As Integer)
            items = arr
            lastPosition = lastpos
        End Sub

#End Region

#Region " Methods "

        Public Overridable Sub Reset() Implements IEnumerator.Reset
            cursor = 0
        End Sub

        Public Overridable Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Try
                ' The cursor starts at 0, so the first call moves to index 1, where the first
                ' item is stored.
                cursor += 1

                If cursor > lastPosition Then
                    Return False
                End If

                Return True
            Catch ex As Exception
            End Try
        End Function

        Public Overridable ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                If cursor > lastPosition Then
                    Throw New InvalidOperationException("")
                End If

                Current = items(cursor)
            End Get
        End Property

#End Region

    End Class

#End Region

End Class
