' Part of VSHost, the stand-in for Visual Studio .NET that loads the add-in. Visual Studio hands an
' add-in COM objects that implement EnvDTE's interfaces; here a plain class holds only the members
' that the add-in calls, and this proxy lets it pass for each EnvDTE interface it is cast to.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

''' <summary>
''' A plain class that the add-in sees through a proxy as an EnvDTE object.
''' </summary>
Public MustInherit Class StandIn
    Inherits MarshalByRefObject

    Private proxyObject As Object

    ''' <summary>
    ''' The one proxy of this object, so that the add-in may compare and hash what it is given.
    ''' </summary>
    Public ReadOnly Property proxy() As Object
        Get
            If proxyObject Is Nothing Then proxyObject = New Stand(Me).GetTransparentProxy()
            Return proxyObject
        End Get
    End Property

    ''' <summary>
    ''' The plain object behind a proxy; any other value as it is.
    ''' </summary>
    Public Shared Function unwrap(ByVal value As Object) As Object
        If Not value Is Nothing AndAlso RemotingServices.IsTransparentProxy(value) Then
            Dim real As Stand = TryCast(RemotingServices.GetRealProxy(value), Stand)
            If Not real Is Nothing Then Return real.target
        End If
        Return value
    End Function

    ''' <summary>
    ''' What the add-in is handed for a value: proxies for plain objects, also inside arrays and
    ''' enumerations.
    ''' </summary>
    Public Shared Function wrap(ByVal value As Object) As Object
        If TypeOf value Is StandIn Then Return CType(value, StandIn).proxy
        If TypeOf value Is Object() Then Return Array.ConvertAll(CType(value, Object()), AddressOf wrap)
        If TypeOf value Is IEnumerator Then Return New WrappingEnumerator(CType(value, IEnumerator))
        Return value
    End Function

    Private Class WrappingEnumerator
        Implements IEnumerator
        Private ReadOnly inner As IEnumerator
        Public Sub New(ByVal inner As IEnumerator)
            Me.inner = inner
        End Sub
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                Return wrap(inner.Current)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Return inner.MoveNext()
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            inner.Reset()
        End Sub
    End Class
End Class

''' <summary>
''' Forwards each call, by its method name (get_Name, add_Click, GetEnumerator, ...), to the plain
''' object, and may be cast to any EnvDTE or VSLangProj interface.
''' </summary>
Friend Class Stand
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Friend ReadOnly target As StandIn

    Public Sub New(ByVal target As StandIn)
        MyBase.New(target.GetType())
        Me.target = target
    End Sub

    Public Property TypeName() As String Implements IRemotingTypeInfo.TypeName
        Get
            Return target.GetType().FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        If fromType.IsInstanceOfType(target) Then Return True
        Return fromType.IsInterface AndAlso (fromType.Namespace = "EnvDTE" OrElse fromType.Namespace = "VSLangProj")
    End Function

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim message As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim args() As Object = message.Args
        For i As Integer = 0 To args.Length - 1
            args(i) = StandIn.unwrap(args(i))
        Next
        Try
            Dim method As MethodInfo = findMethod(message.MethodName, args.Length)
            If method Is Nothing AndAlso message.MethodName.StartsWith("get_") AndAlso args.Length = 0 Then
                ' A public field stands for a read-only property of the same name.
                Dim field As FieldInfo = target.GetType().GetField(message.MethodName.Substring(4), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If Not field Is Nothing Then Return New ReturnMessage(StandIn.wrap(field.GetValue(target)), Nothing, 0, message.LogicalCallContext, message)
            End If
            If method Is Nothing Then
                Throw New MissingMemberException(target.GetType().Name, message.MethodName)
            End If
            Dim params() As ParameterInfo = method.GetParameters()
            Dim callArgs(params.Length - 1) As Object
            For i As Integer = 0 To params.Length - 1
                If i < args.Length AndAlso Not args(i) Is Type.Missing Then
                    callArgs(i) = args(i)
                ElseIf params(i).IsOptional Then
                    callArgs(i) = params(i).DefaultValue
                End If
            Next
            Dim result As Object = method.Invoke(target, callArgs)
            For i As Integer = 0 To Math.Min(args.Length, callArgs.Length) - 1
                args(i) = StandIn.wrap(callArgs(i))
            Next
            Return New ReturnMessage(StandIn.wrap(result), args, args.Length, message.LogicalCallContext, message)
        Catch ex As TargetInvocationException
            Return New ReturnMessage(ex.InnerException, message)
        Catch ex As Exception
            Return New ReturnMessage(ex, message)
        End Try
    End Function

    ''' <summary>
    ''' The public method of that name that takes the most of the given arguments.
    ''' </summary>
    Private Function findMethod(ByVal name As String, ByVal argCount As Integer) As MethodInfo
        Dim best As MethodInfo = Nothing
        For Each m As MethodInfo In target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
            If String.Compare(m.Name, name, True) <> 0 Then Continue For
            Dim n As Integer = m.GetParameters().Length
            If n = argCount Then Return m
            If best Is Nothing OrElse Math.Abs(n - argCount) < Math.Abs(best.GetParameters().Length - argCount) Then best = m
        Next
        Return best
    End Function
End Class
