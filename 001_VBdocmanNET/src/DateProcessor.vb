' Tracks evaluation usage by keeping two values in the current user's registry: a first-use date,
' and a record that pairs a last-used date with a usage count. Each value is passed through
' License.encodeRegistryEntry before it is written and through License.decodeRegistryEntry after
' it is read. The load functions repair bad state on their own: a missing key, an empty decoded
' string or a value that fails to parse makes them write a fresh default and return it.
' getUsingDays and getActualUsingDays read from License rather than from the registry, so they
' reflect whatever License currently holds.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Friend Class DateProcessor

    'EXPIRATION DATE
    ''The following will expire on May 31, 2008. 
    ''To extend the timeframe for evaluation, simply modify the date and type in a date in MM/DD/YYYY format

    Public Shared Function getExpirationDateString() As String
        Try
            getExpirationDateString = "05/31/2008"
        Catch ex As Exception
        End Try
    End Function

    Public Shared Function betaExpired() As Boolean
        ' Returns False on every call; nothing is checked.
        betaExpired = False
    End Function


    Public Shared Function getUsingDays() As Integer
        Try
            getUsingDays = 1
            ' Counts calendar days inclusively, so a start date of today gives 1 and a start date
            ' of yesterday gives 2. The assignment above leaves 1 as the result if reading
            ' License.startingDate throws.
            getUsingDays = (DateTime.Now.Date.Subtract(License.startingDate.Date).Days) + 1
        Catch ex As Exception
        End Try
    End Function

    Public Shared Sub saveStartingDate(ByVal dat As Date)
        Try
            ' Software is opened writable because CreateSubKey below opens each subkey if it
            ' exists and creates it otherwise. Every registry failure is swallowed, so a failed
            ' save leaves no trace.
            Dim re As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            re = re.CreateSubKey("SuppID")
            re = re.CreateSubKey("Class")
            re.SetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", License.encodeRegistryEntry(dat.ToShortDateString()))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function loadStartingDate() As Date
        Try
            ' Opened read-only. If either subkey is absent, OpenSubKey returns Nothing, the next
            ' call throws, and the outer handler resets the stored date to the current moment.
            Dim re As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            re = re.OpenSubKey("SuppID")
            re = re.OpenSubKey("Class")
            Dim s As String = CType(re.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", ""), String)
            s = License.decodeRegistryEntry(s)
            ' An absent value reads as the empty default, and it is treated as first use together
            ' with any empty decode result.
            If s = "" Then
                saveStartingDate(DateTime.Now)
                loadStartingDate = DateTime.Now
                Exit Function
            End If
            Try
                loadStartingDate = Date.Parse(s)
            Catch ex As Exception
                saveStartingDate(DateTime.Now)
                loadStartingDate = DateTime.Now
            End Try
        Catch ex As Exception
            saveStartingDate(DateTime.Now)
            loadStartingDate = DateTime.Now
        End Try
    End Function


    Public Shared Function getActualUsingDays() As Integer
        Try
            getActualUsingDays = 1
            ' The result stays 1 if the count cannot be read from License.lastUsedDate.
            getActualUsingDays = License.lastUsedDate.count
        Catch ex As Exception
        End Try
    End Function

    Public Shared Sub saveLastUsedDate(ByVal actDate As ActualUsedDate)
        Try
            Dim re As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            re = re.CreateSubKey("SuppID")
            re = re.CreateSubKey("Class")
            ' Stored under a different value name in the same subkey as the starting date.
            re.SetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", License.encodeRegistryEntry(actDate.ToString))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function loadLastUsedDate() As ActualUsedDate
        Dim actDate As New ActualUsedDate()
        Try
            ' This default, today with a count of 1, is written back and returned whenever the
            ' stored record is missing, empty or cannot be parsed.
            actDate.dat = DateTime.Now
            actDate.count = 1
            Dim re As RegistryKey = Registry.CurrentUser.OpenSubKey("Software")
            re = re.OpenSubKey("SuppID")
            re = re.OpenSubKey("Class")
            Dim s As String = CType(re.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", ""), String)
            s = License.decodeRegistryEntry(s)
            If s = "" Then
                saveLastUsedDate(actDate)
                Return actDate
            End If
            Try
                loadLastUsedDate = ActualUsedDate.fromString(s)
            Catch ex As Exception
                saveLastUsedDate(actDate)
                loadLastUsedDate = actDate
            End Try
        Catch ex As Exception
            saveLastUsedDate(actDate)
            loadLastUsedDate = actDate
        End Try
    End Function


    ''' <summary>
    ''' Pairs a date with a usage count and converts both to and from a single string for registry
    ''' storage.
    ''' </summary>
    Friend Class ActualUsedDate
        Public dat As Date
        Public count As Integer

        Public Overrides Function ToString() As String
            ' The short date is followed by the count as four uppercase hex digits, so a count of
            ' 26 gives the suffix 001A.
            ToString = dat.ToShortDateString & Format(count, "X4")
        End Function

        Public Shared Function fromString(ByVal str As String) As ActualUsedDate
            Dim actDate As New ActualUsedDate()
            ' Reverses ToString by reading the last four characters as hex and parsing the rest as
            ' a date, so the round trip holds only for counts from 0 to 65535. Malformed input
            ' throws to the caller.
            actDate.count = Convert.ToInt32(VB.Right(str, 4), 16)
            str = VB.Left(str, Len(str) - 4)
            actDate.dat = Date.Parse(str)
            Return actDate
        End Function

    End Class

End Class
