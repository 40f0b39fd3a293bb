' Describes one procedure parameter: its name, type, default text, and its Optional, ByVal and
' ParamArray flags. A Parameter is filled either from an EnvDTE.CodeParameter or from a
' declaration string. From a CodeParameter, the source text is read between its edit points and
' scanned for keywords, while name and type come from the code model. A declaration string is
' parsed as text alone. parseParamsFromDeclaration cuts the argument list out of a whole procedure
' declaration and builds one Parameter per piece. Each constructor sets the defaults (by value,
' not optional, type Object, empty name and default) and discards parse errors, so a failed parse
' leaves defaults or partly parsed values.
Option Strict Off
Option Explicit On
Imports EnvDTE
Public Class Parameter
	
    ''' <summary>
    ''' Passed to Link.coerceToClassOrInterfaceFullName during string parsing. Only the two-argument
    ''' string constructor sets it; the others leave it Nothing.
    ''' </summary>
    Friend VBinstance As DTE = Nothing
    Private mvaraOptional As Boolean
    Private mvaraByVal As Boolean
    Private mvarpArray As Boolean
    Private mvaraName As String
    Private mvaraType As String
    Private mvaraDefault As String

    Public ReadOnly Property isOptional() As Boolean
        Get
            Return mvaraOptional
        End Get
    End Property

    Public ReadOnly Property isByVal() As Boolean
        Get
            Return mvaraByVal
        End Get
    End Property

    Public ReadOnly Property isParamArray() As Boolean
        Get
            Return mvarpArray
        End Get
    End Property

    'parameter name
    Public ReadOnly Property paramName() As String
        Get
            Return mvaraName
        End Get
    End Property

    'type of parameter
    Public ReadOnly Property paramType() As String
        Get
            Return mvaraType
        End Get
    End Property

    Public ReadOnly Property defaultValue() As String
        Get
            Return mvaraDefault
        End Get
    End Property
	
	'here is symmetric constructor for parsing parameter from EnvDTE.CodeParameter
	'and from (a string which is a parameter declaration)
    Public Sub New(ByVal param As CodeParameter)
        MyBase.New()
        mvaraOptional = False
        mvaraByVal = True
        mvarpArray = False
        mvaraName = ""
        mvaraType = "Object"
        mvaraDefault = ""
        Try
            ' parse needs a live code-model parameter, and any exception it throws is discarded,
            ' leaving the defaults set above.
            Call parse(param)
        Catch e As Exception
        End Try
    End Sub
	
    Public Sub New(ByVal paramDeclaration As String)
        MyBase.New()
        mvaraOptional = False
        mvaraByVal = True
        mvarpArray = False
        mvaraName = ""
        mvaraType = "Object"
        mvaraDefault = ""
        Try
            ' VBinstance stays Nothing here, so the type lookup during parsing gets no DTE.
            Call parseParamString(paramDeclaration)
        Catch e As Exception
        End Try
    End Sub
	
    Public Sub New(ByVal paramDeclaration As String, ByVal vbinstance As DTE)
        MyBase.New()
        mvaraOptional = False
        mvaraByVal = True
        mvarpArray = False
        mvaraName = ""
        mvaraType = "Object"
        mvaraDefault = ""
        Try
            Me.VBinstance = vbinstance
            Call parseParamString(paramDeclaration)
        Catch e As Exception
        End Try
    End Sub
	
    Private Sub parse(ByVal param As EnvDTE.CodeParameter)
        Dim paramDeclaration As String
        Dim index As Long
        paramDeclaration = getParamDeclarationString(param)
        ' Keywords are searched anywhere in the source text, not only at its start. A result of 0
        ' is taken as not found.
        index = findTokenNotInQuote(paramDeclaration, "Optional ", 1)
        If index <> 0 Then
            mvaraOptional = True
        Else
            mvaraOptional = False
        End If
        index = findTokenNotInQuote(paramDeclaration, "ParamArray ", 1)
        If index <> 0 Then
            mvarpArray = True
        Else
            mvarpArray = False
        End If
        index = findTokenNotInQuote(paramDeclaration, "ByVal ", 1)
        If index <> 0 Then
            mvaraByVal = True
        Else
            ' Without a keyword the parameter is passed by value, as the language does.
            mvaraByVal = findTokenNotInQuote(paramDeclaration, "ByRef ", 1) = 0
        End If
        ' Type and name come from the code model rather than the text, with array parentheses
        ' appended as returned by Wrapper.getArrayParentheses.
        mvaraType = param.Type.AsFullName
        mvaraType = mvaraType & Wrapper.getArrayParentheses(param, "(", ")")
        mvaraName = param.Name
        index = findTokenNotInQuote(paramDeclaration, "= ", 1)
        If index = 0 Then
            mvaraDefault = ""
        Else
            ' The default is the text after the first "= ". For Optional ByVal n As Integer = 5
            ' that text is 5, and Trim removes any extra spaces.
            mvaraDefault = Mid(paramDeclaration, index + 2)
            mvaraDefault = Trim(mvaraDefault)
        End If
        ' A ParamArray argument may be omitted by callers, so it is reported as optional.
        If isParamArray Then
            mvaraOptional = True
        End If
    End Sub
	
    Private Function getParamDeclarationString(ByVal param As EnvDTE.CodeParameter) As String
        Dim result As String
        Dim endEditPoint, startEditPoint As EnvDTE.EditPoint
        ' Reads the parameter's raw source text between its start and end points. A space,
        ' underscore and carriage return sequence is replaced by a space so that keyword searches
        ' see one line. Any failure returns "".
        result = ""
        Try
            startEditPoint = param.StartPoint.CreateEditPoint
            endEditPoint = param.EndPoint.CreateEditPoint
            result = startEditPoint.GetText(endEditPoint)
            result = Replace(result, " _" & vbCr, " ")
        Catch e As Exception
        End Try
        getParamDeclarationString = result
    End Function
	
    'Return the location of the ")" of the parameter list
    Private Shared Function endOfArgs(ByVal declaration As String) As Integer
        Dim index As Long
        ' The search starts just after the first "(", found with plain InStr; with no "(" it
        ' starts at position 1.
        index = InStr(1, declaration, "(")
        endOfArgs = findTerminatingParenth(declaration, index + 1)
    End Function
	
    'Starting at first character, inside or
    'just outside parentheses, finds the terminating parenth
    'Requires declaration string and location of first character to start evaluating
    Private Shared Function findTerminatingParenth(ByVal str As String, ByVal start As Integer) As Integer
        Dim index1, index2 As Long
        ' Each pass takes the next ")" and checks whether a "(" opens before it; if so, that ")"
        ' closes a nested pair and the search resumes after it. Example: for Sub f(a(), b)
        ' starting at 7, the first ")" is at 9 with "(" at 8, so the search moves to 10. The next
        ' ")" is at 13 with no "(" after 10, giving 13. With no ")" at all the result is 0.
        Do 
            index1 = findTokenNotInQuote(str, ")", start)
            If index1 = 0 Then Exit Do
            index2 = findTokenNotInQuote(str, "(", start)
            start = index1 + 1
        Loop While index2 > 0 And index2 < index1
        findTerminatingParenth = index1
    End Function
	
    Public Shared Function parseParamsFromDeclaration(ByVal declaration As String, Optional ByVal vbinstance As DTE = Nothing) As Microsoft.VisualBasic.Collection
        Dim result As Microsoft.VisualBasic.Collection
        Dim param As Parameter
        Dim index, startIndex, endIndex As Integer
        Dim paramsDeclaration As String
        Try
            result = New Microsoft.VisualBasic.Collection
            ' A leading attribute block in angle brackets is cut off first, so its own parentheses
            ' are not taken for the argument list.
            If Left(declaration, 1) = "<" Then
                index = findTokenNotInQuote(declaration, ">", 1)
                If index > 0 Then declaration = Mid(declaration, index + 1)
            End If
            ' startIndex is just past the first "(" and endIndex just before its matching ")". For
            ' Sub f(ByVal a As Integer, b) these are 7 and 27, which leaves ByVal a As Integer, b.
            startIndex = InStr(1, declaration, "(") + 1
            endIndex = endOfArgs(declaration) - 1
            paramsDeclaration = Left(declaration, endIndex)
            paramsDeclaration = Mid(paramsDeclaration, startIndex)
            'arg declarations separated by ", "
            Do While paramsDeclaration <> ""
                ' Splitting that text on ", " gives ByVal a As Integer, then b. An empty argument
                ' list, as in Sub f(), yields an empty collection.
                index = findTokenNotInQuote(paramsDeclaration, ", ", 1)
                If index = 0 Then
                    param = New Parameter(paramsDeclaration, vbinstance)
                    paramsDeclaration = ""
                Else
                    param = New Parameter(Left(paramsDeclaration, index - 1), vbinstance)
                    paramsDeclaration = Mid(paramsDeclaration, index + 2)
                End If
                result.Add(param)
            Loop 
        Catch e As Exception
        End Try
        ' After an error, the parameters parsed so far are returned.
        parseParamsFromDeclaration = result
    End Function
	
    Private Sub parseParamString(ByVal line As String)
        Dim typeParens, newType As String
        Dim index As Long

        Dim indexParens, indexLast As Integer

        Dim hasPassingKeyword As Boolean
        hasPassingKeyword = False

        ' hasPassingKeyword marks that an explicit passing keyword leads the line. "ByVal " and
        ' "ByRef " have the same length, so one skip covers both.
        index = findTokenNotInQuote(line, "ByRef ", 1)
        If index <> 0 Then
            hasPassingKeyword = True
        End If

        index = findTokenNotInQuote(line, "ByVal ", 1)
        If index <> 0 Then
            mvaraByVal = True
            hasPassingKeyword = True
        Else
            ' Only ByRef, found above, passes by reference; with no keyword at all the language
            ' passes by value.
            mvaraByVal = Not hasPassingKeyword
        End If

        index = findTokenNotInQuote(line, "Optional ", 1)
        If index <> 0 Then
            mvaraOptional = True
        Else
            mvaraOptional = False
        End If

        index = findTokenNotInQuote(line, "ParamArray ", 1)
        If index <> 0 Then
            mvarpArray = True
        Else
            mvarpArray = False
        End If

        'paramtype
        index = findTokenNotInQuote(line, " As ", 1)
        ' The type is the word after " As ", up to the next space. A following New is skipped, so
        ' ByVal c As New Collection gives Collection. With no As clause the type is Object.
        If index = 0 Then
            mvaraType = "Object" 'type not specified, so it's object
        Else
            index = index + 4
            indexLast = findTokenNotInQuote(line, " ", index)
            If indexLast <> 0 Then
                mvaraType = Left(line, indexLast - 1)
                mvaraType = Mid(mvaraType, index)
                If mvaraType = "New" Then
                    index = indexLast + 1
                    indexLast = findTokenNotInQuote(line, " ", index)
                    If indexLast <> 0 Then
                        mvaraType = Left(line, indexLast - 1)
                        mvaraType = Mid(mvaraType, index)
                    Else
                        mvaraType = Mid(line, index)
                    End If
                End If
            Else
                mvaraType = Mid(line, index)
            End If
            mvaraType = Trim(mvaraType)
        End If

        ' Skips the leading keywords by adding the length of each one present plus its space, in
        ' the order Optional, ByVal or ByRef, ParamArray. LTrim then removes any leftover spaces
        ' before the name.
        index = 1
        If isOptional Then index = index + Len("Optional ")
        If hasPassingKeyword Then index = index + Len("ByVal ")
        If isParamArray Then index = index + Len("ParamArray ")
        line = Mid(line, index) 'get string just after beginning string
        line = LTrim(line)

        'get paramName
        index = 1
        ' The name ends at the first space; a bare name with no As clause is taken whole.
        indexLast = findTokenNotInQuote(line, " ", index)
        If indexLast <> 0 Then
            mvaraName = Left(line, indexLast - 1)
            mvaraName = Mid(mvaraName, index)
        Else
            mvaraName = Mid(line, index)
        End If

        ' Array parentheses written on the name move to the type, so arr() As String gives name
        ' arr and type String().
        indexParens = InStr(mvaraName, "(")
        If indexParens > 0 Then
            mvaraType = mvaraType & Mid(mvaraName, indexParens) 'get array parentheses from paramName and put on end of paramType
            mvaraName = Left(mvaraName, indexParens - 1) 'name is string up to beginning "("
        End If

        'determine type declaration character
        Select Case Right(paramName, 1)
            ' A type character is stripped from the name, and it sets the type only when no As
            ' clause gave one. For example, id$ with no As clause becomes id of type String.
            Case "%"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "Integer"
                End If
            Case "&"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "Long"
                End If
            Case "$"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "String"
                End If
            Case "@"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "Decimal"
                End If
            Case "#"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "Double"
                End If
            Case "!"
                mvaraName = Left(paramName, Len(paramName) - 1)
                If paramType = "Object" Then
                    mvaraType = "Single"
                End If
        End Select

        'if parameter is an array, coerce type
        indexParens = InStr(mvaraType, "(")
        If indexParens > 0 Then
            newType = Left(mvaraType, indexParens - 1)
            typeParens = Mid(mvaraType, indexParens)
        Else
            newType = mvaraType
            typeParens = ""
        End If
        ' Only the element type, without parentheses, is looked up as a class or interface full
        ' name, and the parentheses are put back afterwards. A Nothing result keeps the type as
        ' written.
        newType = Link.coerceToClassOrInterfaceFullName(newType, VBinstance)
        If Not newType Is Nothing Then
            mvaraType = newType & typeParens
        End If

        'default value
        index = findTokenNotInQuote(line, "= ", 1)
        ' The default is read from the line after the keywords were cut off, as the trimmed text
        ' after the first "= ".
        If index = 0 Then
            mvaraDefault = ""
        Else
            mvaraDefault = Mid(line, index + 2)
            mvaraDefault = Trim(mvaraDefault)
        End If

        ' As in parse, a ParamArray parameter is reported as optional.
        If isParamArray Then
            mvaraOptional = True
        End If

    End Sub
End Class
