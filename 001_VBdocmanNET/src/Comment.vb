' Reads, strips and deletes the documentation comment above a code element in a Visual Studio
' editor buffer, reads the comment block that opens a document, and copies selected code to the
' clipboard as a commented code block. All members share the configured commentStyleRecognize and
' commentStyleProduce settings, which choose between quote comments opened by "'**" and lines
' carrying xmlCommentLinePrefix. getComment and getModuleComment record the style they found in
' lastCommentType, so a caller should read that field right after either call, before passing the
' lines to uncommentLines. removeComment repeats getComment's upward scan to find the same block,
' and for the "'**" style also deletes the opener line.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Public Class Comment
	
	''' <summary>
	''' Style found by the latest getComment or getModuleComment call; both reset it to noneComment
	''' first and set it only once lines were collected.
	''' </summary>
	Friend Shared lastCommentType As commentStyle
	
    Public Sub New()
        'This is a shared Class Therefor there is no need for contructor(s).
    End Sub

	Friend Shared Function uncommentLines(ByVal comment As Collection, Optional ByVal commentType As commentStyle = commentStyle.vbdocmanComment) As Collection
		
		Dim newComment As New Collection
		Dim line As Object
		
		For Each line In comment
			line = Trim(line)
			line = LTrimAlsoTabs(line)
			
			Select Case commentType
				Case commentStyle.xmlComment
					If Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
						line = Mid(line, Len(xmlCommentLinePrefix) + 1)
					End If
				Case Else
					If Left(line, 1) = "'" Then
						line = Mid(line, 2)
					End If
			End Select
			
			newComment.Add(line)
		Next 
		
		Return newComment
		
	End Function
	
	Public Shared Function getComment(ByVal wrapper As VBdocmanNET.Wrapper) As Microsoft.VisualBasic.Collection
		
		Dim comment As New Collection
		lastCommentType = commentStyle.noneComment
		
		' With recognition turned off, an empty collection is returned and lastCommentType stays
		' noneComment.
		If commentStyleRecognize = commentStyle.noneComment Then GoTo lastLine
		
		Dim line As String
		Dim ep As EnvDTE.EditPoint = wrapper.startPoint
		Dim lineNum As Integer = ep.Line
		Dim c As Integer
		Dim cT As commentStyle
		
		If lineNum > 1 Then
			
			' Skip blank lines between the element and its comment; if every line above is blank
			' the loop ends with c = 0.
			For c = lineNum - 1 To 1 Step -1
				line = getLine(c, ep)
				line = Trim(line)
				line = LTrimAlsoTabs(line)
				If line = "" Then
					ep.LineUp(1)
				Else
					Exit For
				End If
			Next 
			
			lineNum = c
			
			cT = commentStyle.noneComment
			
			For c = c To 1 Step -1
				line = getLine(c, ep)
				line = Trim(line)
				line = LTrimAlsoTabs(line)
				If Left(line, 1) <> "'" Then
					If recognizeXML Then
						c = c + 1
						cT = commentStyle.xmlComment
						Exit For
					Else
						GoTo lastLine
					End If
				ElseIf recognizeVBdocman Then
					If Left(line, 3) = "'**" Then
						cT = commentStyle.vbdocmanComment
						c = c + 1
						Exit For
					End If
				End If
			Next 
			
			If cT = commentStyle.noneComment Then
				If Not recognizeXML Then GoTo lastLine
				cT = commentStyle.xmlComment
			End If
			
			' When the nearest non-blank line above the element is not a comment, c is lineNum + 1
			' and nothing is read.
			If c <= lineNum Then
				For c = c To lineNum
					comment.Add(LTrimAlsoTabs(Trim(getLine(c, ep))))
				Next c
				lastCommentType = cT
			End If
			
			' In an XML block only lines with the prefix count, so plain quote lines mixed in are
			' dropped; if none remain, the style resets to noneComment.
			If cT = commentStyle.xmlComment Then
				Dim xmlComment As New Collection
				For Each line In comment
					If Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
						xmlComment.Add(line)
					End If
				Next line
				
				comment = xmlComment
				
				If comment.Count = 0 Then
					lastCommentType = commentStyle.noneComment
				End If
				
			End If
			
		End If
		
lastLine: 
		Return comment
		
	End Function
	
	''' <summary>
	''' Deletes the comment block above the wrapper's element and returns an edit point at the start
	''' of the deleted range, or Nothing when nothing was deleted.
	''' </summary>
	Public Shared Function removeComment(ByVal wrapper As Wrapper) As EnvDTE.EditPoint
		
		If commentStyleRecognize = commentStyle.noneComment Then GoTo lastLine
		
		Dim removeEP As EnvDTE.EditPoint
		Dim ep As EnvDTE.EditPoint = wrapper.startPoint
		Dim line As String
		Dim lineNum As Integer = ep.Line
		Dim c As Integer
		Dim end1 As Integer
		Dim cT As commentStyle
		
		If lineNum > 1 Then
			For c = lineNum - 1 To 1 Step -1
				line = getLine(c, ep)
				line = Trim(line)
				line = LTrimAlsoTabs(line)
				If line = "" Then
					ep.LineUp(1)
				Else
					Exit For
				End If
			Next 
			
			' end1 is the last comment line; blank lines between it and the element stay in place.
			end1 = c
			
			cT = commentStyle.noneComment
			
			For c = c To 1 Step -1
				line = getLine(c, ep)
				line = Trim(line)
				line = LTrimAlsoTabs(line)
				If Left(line, 1) <> "'" Then
					If recognizeXML Then
						c = c + 1
						cT = commentStyle.xmlComment
						Exit For
					Else
						GoTo lastLine
					End If
				ElseIf recognizeVBdocman Then
					' Unlike getComment, c stays on the "'**" line, so the opener is deleted along
					' with the text.
					If Left(line, 3) = "'**" Then
						cT = commentStyle.vbdocmanComment
						Exit For
					End If
				End If
			Next 
			
			If cT = commentStyle.noneComment Then
				If Not recognizeXML Then GoTo lastLine
				cT = commentStyle.xmlComment
			End If
			
			' Plain quote lines above the first line with the XML prefix are no part of the doc
			' comment, as getComment reads it, so they stay.
			If cT = commentStyle.xmlComment Then
				While c <= end1 AndAlso Left(LTrimAlsoTabs(Trim(getLine(c, ep))), Len(xmlCommentLinePrefix)) <> xmlCommentLinePrefix
					c = c + 1
				End While
			End If
			
			' The range runs from the start of line c to just past the line break that ends line
			' end1, so whole lines vanish without leaving an empty one.
			If c <= end1 Then
				removeEP = ep.CreateEditPoint
				removeEP.MoveToLineAndOffset(c, 1)
				Dim ep2 As EnvDTE.EditPoint = ep.CreateEditPoint
				ep2.MoveToLineAndOffset(end1, 1)
				ep2.EndOfLine()
				ep2.CharRight(1)
				removeEP.Delete(ep2)
			End If
			
		End If
		
lastLine: 
		Return removeEP
		
	End Function
	
	Private Shared Function recognizeXML() As Boolean
        Return commentStyleRecognize = commentStyle.bothComments Or commentStyleRecognize = commentStyle.xmlComment
    End Function 'recognizeXML 
	
	Private Shared Function recognizeVBdocman() As Boolean
		Return commentStyleRecognize = commentStyle.bothComments Or commentStyleRecognize = commentStyle.vbdocmanComment
    End Function 'recognizeVBdocman 
	
	''' <summary>
	''' Reads the comment block that opens the document containing cmo, starting from the document's
	''' first non-blank line rather than from cmo's own position.
	''' </summary>
	Public Shared Function getModuleComment(ByVal cmo As EnvDTE.CodeElement) As Microsoft.VisualBasic.Collection
		
		Dim cmt As New Collection
		lastCommentType = commentStyle.noneComment
		
		' Any exception ends the read silently, returning the lines collected so far with
		' lastCommentType still noneComment.
		Try
			Dim ep As EnvDTE.EditPoint = cmo.StartPoint.CreateEditPoint
			ep.StartOfDocument()
			Dim line As String
			Dim c As Integer = 1
			
            While Not ep.AtEndOfDocument
                line = getLine(c, ep)
                line = Trim(line)
                line = LTrimAlsoTabs(line)
                If line = "" Then
                    c = c + 1

                    ep.LineDown(1)
                    ' go to the next line
                Else
                    Exit While
                End If
            End While

            ' at this point line contains the first NOT-EMPTY line
            ' and c contains the number of this line

            Dim ct As commentStyle = getCommentType(line)

            ' The first non-blank line must open a comment in a recognized style; otherwise the
            ' result is empty.
            If ct = commentStyle.noneComment Then GoTo lastLine
			
			
			Dim c2 As Integer = c + 1
			' c2 will serve as line counter, c will serve as first valid line
			
			Do 
				' Each line after the opener must continue the style: any quote line for the "'**"
				' style, a prefixed line for XML. Read errors on a line are ignored and the scan
				' moves on.
				Try
					line = getLine(c2, ep)
					ep.LineDown(1)
					line = Trim(line)
					line = LTrimAlsoTabs(line)
					If Not isLegalCommentLine(line, ct) Then
						c2 = c2 - 1 ' give this line a chance to be checked as
						Exit Do ' the first line after a legal comment
					End If
				Catch e As Exception
				End Try
				c2 = c2 + 1
			Loop Until ep.AtEndOfDocument
			
			' c < c2 needs at least one continuation line after the opener. An XML block keeps its
			' first line, while a "'**" block drops the opener as getComment does. Lines are
			' stored untrimmed.
			If c < c2 Then
				If ct = commentStyle.xmlComment Then
					c = c
				Else
					c = c + 1
				End If
				For c = c To c2
					cmt.Add(getLine(c, ep))
				Next c
				lastCommentType = ct
			End If
			
		Catch e As Exception
		End Try
		
lastLine: 
		Return cmt
		
	End Function
	
	''' <summary>
	''' GetLines with an end one past lineNumber yields just that line. A trailing carriage return
	''' is cut, and any failure gives an empty string.
	''' </summary>
	Private Shared Function getLine(ByVal lineNumber As Integer, ByVal ep As EnvDTE.EditPoint) As String
		Try
            Dim result As String = ""
            ' get the line and return it
            result = ep.GetLines(lineNumber, lineNumber + 1)
			If Right(result, 1) = vbCr Then
				result = Left(result, Len(result) - 1)
			End If
			Return result
		Catch e As Exception
			Return ""
		End Try
    End Function 'GetLine

    ''' <summary>
    ''' Classifies a trimmed line by its opener, checking only the styles the configuration
    ''' recognizes; with both, "'**" is tested before the XML prefix.
    ''' </summary>
    Private Shared Function getCommentType(ByVal line As String) As commentStyle

        Dim result As commentStyle = commentStyle.noneComment

        ' return it depending on the configured kind of comment
        Select Case commentStyleRecognize
            Case commentStyle.vbdocmanComment
                If Left(line, 3) = "'**" Then
                    result = commentStyle.vbdocmanComment
                End If
            Case commentStyle.xmlComment
                If Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
                    result = commentStyle.xmlComment
                End If
            Case commentStyle.bothComments
                If Left(line, 3) = "'**" Then
                    result = commentStyle.vbdocmanComment
                ElseIf Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
                    result = commentStyle.xmlComment
                End If
        End Select

        Return result

    End Function 'GetCommentType 

    ''' <summary>
    ''' Continuation rule for getModuleComment: XML blocks need the prefix on every line, and any
    ''' other style accepts any quote line.
    ''' </summary>
    Private Shared Function isLegalCommentLine(ByVal line As String, ByVal commentType As commentStyle) As Boolean
		
		Dim result As Boolean = False
		
		Select Case commentType
			Case commentStyle.xmlComment
				If Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
					result = True
				End If
			Case Else
				If Left(line, 1) = "'" Then
					result = True
				End If
		End Select
		
		Return result
		
	End Function
	
	''' <summary>
	''' Accepts exactly the lines that getCommentType classifies as a style other than noneComment.
	''' </summary>
	Private Function isStartOfLegalComment(ByVal line As String) As Boolean
		
		Dim result As Boolean = False
		
		Select Case commentStyleRecognize
			Case commentStyle.vbdocmanComment
				If Left(line, 3) = "'**" Then
					result = True
				End If
			Case commentStyle.xmlComment
				If Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix Then
					result = True
				End If
			Case commentStyle.bothComments
				If (Left(line, 3) = "'**") Or (Left(line, Len(xmlCommentLinePrefix)) = xmlCommentLinePrefix) Then
					result = True
				End If
		End Select
		
		Return result
	End Function 
	
	''' <summary>
	''' Joins lines with CrLf. The separator is added only once result is non-empty, so leading
	''' empty lines vanish (for example "", "a" gives "a"), and an empty collection returns Nothing.
	''' </summary>
	Public Shared Function toOneString(ByVal comment As Collection) As String
		
		Dim line As String
		Dim result As String
		
		For Each line In comment
			If Len(result) > 0 Then result = result & vbCrLf
			result = result & line
		Next 
		
		Return result
		
	End Function
	
    ''' <summary>
    ''' Any producing style other than vbdocmanComment, bothComments included, yields the XML form.
    ''' Failures, such as having no active document, are swallowed without any message.
    ''' </summary>
    Public Shared Sub copyAsCode(ByVal VBInstance As EnvDTE.DTE)

        Try
            Dim selection As EnvDTE.TextSelection

            selection = VBInstance.ActiveDocument.Selection


            ' copy the code into the clipboard as a commented code 
            ' (both Code-Comment'ing standards) 
            Dim code As String = selection.Text

            If commentStyleProduce = commentStyle.vbdocmanComment Then
                code = makeVBdocmanCode(code)
            Else
                code = makeXMLdocCode(code)
            End If

            Clipboard.SetDataObject(code)

        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Splits only on CrLf and quotes each piece. Example: "a = 1" CrLf "b = 2" becomes "'$CODE$",
    ''' "'a = 1", "'b = 2", "'$END-CODE$" joined by CrLf. On failure the text comes back unchanged.
    ''' </summary>
    Private Shared Function makeVBdocmanCode(ByVal code As String) As String
        Try
            Dim ctr As Integer
            Dim cod() As String = Split(code, vbCrLf)
            For ctr = 0 To UBound(cod)
                cod(ctr) = "'" & cod(ctr)
            Next
            Dim result As String = Join(cod, vbCrLf)
            result = "'$CODE$" & vbCrLf & result
            result = result & vbCrLf & "'$END-CODE$"
            Return result
        Catch e As Exception
            Return code
        End Try
    End Function 'makeVBdocmanCode 

    ''' <summary>
    ''' Escaping happens before the prefix and tags are added, so the code tags stay literal markup.
    ''' On failure, the escaped but unwrapped text is returned.
    ''' </summary>
    Private Shared Function makeXMLdocCode(ByVal code As String) As String
        Try
            Dim ctr As Integer

            code = escapeXML(code)

            Dim cod() As String = Split(code, vbCrLf)

            For ctr = 0 To UBound(cod)
                cod(ctr) = xmlCommentLinePrefix & cod(ctr)
            Next

            Dim result As String = Join(cod, vbCrLf)
            result = xmlCommentLinePrefix & "<code>" & vbCrLf & result
            result = result & vbCrLf & xmlCommentLinePrefix & "</code>"
            Return result
        Catch e As Exception
            Return code
        End Try
    End Function 'makeXMLdocCode 

    ''' <summary>
    ''' Ampersands are replaced first; otherwise the ampersand inside every later entity would be
    ''' escaped again. Example: a&lt;b &amp; "c" becomes a&amp;lt;b &amp;amp; &amp;quot;c&amp;quot;.
    ''' </summary>
    Public Shared Function escapeXML(ByVal str As String) As String

        ' replaces all occurences of forbidden chars 
        ' to the escape sequences

        Dim result As String = Replace(str, "&", "&amp;")
        result = Replace(result, "<", "&lt;")
        result = Replace(result, ">", "&gt;")
        result = Replace(result, Chr(34), "&quot;")
        result = Replace(result, "'", "&apos;")

        Return result

    End Function 'escapeXML 

End Class
