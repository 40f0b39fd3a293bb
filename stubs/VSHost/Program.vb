' Part of VSHost, the stand-in for Visual Studio .NET: opens a solution or project, loads the
' add-in as Visual Studio does and shows the window.
Module Program
    <STAThread()>
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("Usage: VSHost.exe SOLUTION.sln|PROJECT.vbproj [FILE.vb]")
            Return 2
        End If
        Dim dte As HostDTE = HostDTE.open(args(0), If(args.Length > 1, args(1), Nothing))
        dte.connectAddIn()
        Application.Run(New MainForm(dte))
        dte.disconnectAddIn()
        Return 0
    End Function
End Module
