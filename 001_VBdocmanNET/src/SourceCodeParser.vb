' Resolves the members named in a declaration's Implements clause into stored wrappers, which
' getInheritedComment uses to borrow their comments.
Option Explicit

Public Class SourceCodeParser

    Public Shared Function findMethodImplements(ByVal wrapper As Wrapper) As Collection
        Dim Result As New Collection
        Dim line As String = wrapper.getOneLineDeclaration

        ' The clause is found as " Implements " outside quotes, and the text after it is split on
        ' commas; for example, "Implements NS.IA.Foo, NS.IB.Bar" gives "NS.IA.Foo" and
        ' "NS.IB.Bar". A nonzero position counts as True.
        Dim pos As Integer = Globals.findTokenNotInQuote(line, " Implements ", 1)
        If pos Then
            Dim rest As String = Mid(line, pos + Len(" Implements "))
            Dim parts() As String = Split(rest, ",")
            Dim method As Wrapper
            For Each part As String In parts
                Dim params As String = ""
                ' Each part is looked up afresh; a miss must not keep the previous part's member.
                method = Nothing
                Try
                    ' The wrapper's own parameter list is added so that an overloaded target
                    ' resolves to the matching signature; other wrapper kinds use the bare name.
                    Select Case TypeName(wrapper)
                        Case "Smethod"
                            params = CType(wrapper, Smethod).getParamList
                        Case "Sproperty"
                            params = CType(wrapper, Sproperty).getParamList
                    End Select
                    part = Trim(part)
                    method = Link.getWrapperFromLink(wrapper, part & params)
                Catch ex As Exception
                End Try
                If Not method Is Nothing Then
                    Result.Add(method)
                Else
                    pos = InStrRev(part, ".")
                    ' An interface not in the store, such as one of the framework's, is not searched.
                    If pos > 0 AndAlso store.interfaces.Contains(Left(part, pos - 1)) Then
                        ' Starting from the stored interface's base, each level is tried with the
                        ' key full name, ".", member name and parameters, then the walk moves to
                        ' that interface's first base. The first hit ends the walk, so each part
                        ' adds at most one wrapper.
                        Dim MemberName As String = Mid(part, pos + 1)
                        Dim intf As Sinterface = store.interfaces(Left(part, pos - 1))
                        Dim iface As EnvDTE.CodeInterface = intf.base
                        While Not iface Is Nothing
                            Try
                                Dim tmp As Wrapper = store.all(iface.FullName & "." & MemberName & params)
                                If Not tmp Is Nothing Then Result.Add(tmp) : Exit While
                            Catch ex As Exception
                            End Try
                            'interfaces can implement only one class
                            Try
                                iface = CType(iface.Bases.Item(1), EnvDTE.CodeInterface)
                            Catch ex As Exception
                                iface = Nothing
                            End Try
                        End While
                    End If
                End If
            Next part
        End If
        Return Result
    End Function

End Class 'SourceCodeParser
