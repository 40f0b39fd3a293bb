''' <summary>
''' Contract for a parsed documentation comment. Collections are VB Collections, indexed from 1.
''' </summary>
Interface CommentParser
    ''' <summary>
    ''' The comment itself is passed and kept as a Collection, so it is read with the same 1-based
    ''' indexing as the list getters.
    ''' </summary>
    Property comment() As Microsoft.VisualBasic.Collection
    Function getSame() As String
    ''' <summary>
    ''' List getters return Collections, not strings, so callers should index from 1 and allow for
    ''' Count being zero.
    ''' </summary>
    Function getSeeList() As Microsoft.VisualBasic.Collection
    Function getExceptionsList() As Microsoft.VisualBasic.Collection
    Function getExample() As String
    Function getParamList() As Microsoft.VisualBasic.Collection
    Function getSettingsList() As Microsoft.VisualBasic.Collection
    Function getDescription() As String
    Function getRemarks() As String
    Function getReturn() As String
    Function getAuthor() As String
    Function getRevision() As String
    Function getVersion() As String
    Function getUser1() As String
    Function getUser2() As String
    ''' <summary>
    ''' Unlike the getters, this flag is writable, so callers can set it on an implementation.
    ''' </summary>
    Property isInCommentEditor() As Boolean
    Function getUser3() As String
    Function getUser4() As String
    Function getUser5() As String
    Function getIncludeSource() As String
    Property parsedWrapper() As Wrapper
End Interface
