' Stores and checks the registration name and code. saveLicenseInfo writes both, encoded by
' encodeRegistryEntry, under the program's Software subkey in LocalMachine and in CurrentUser.
' loadLicenseInfo reads LocalMachine then CurrentUser. isRegistered reloads on each call and
' validates through RegCode only when the stored code's major version is at least the running
' assembly's. loadAllLicenceInfo advances the day-usage count through DateProcessor, and warnTrial
' shows the trial and registration dialogs once the trial period has passed.
Imports Microsoft.Win32
Module License


    Friend licensedTo As String

    Friend startingDate As DateTime

    ''' <summary>
    ''' Holds the last day of use and a count of the days used. loadAllLicenceInfo changes it at
    ''' most once per calendar day.
    ''' </summary>
    Friend lastUsedDate As DateProcessor.ActualUsedDate

    Public Function isRegistered() As Boolean
        Try
            isRegistered = False
            loadLicenseInfo()
            ' A code issued for major version 2 passes this check under major 1 or 2, but not
            ' under 3.
            If licensedTo <> "" And registrationCode.code <> "" AndAlso registrationCode.majorVersionIssued >= getMajorVersionNumber() Then
                isRegistered = validateRegCode(licensedTo, registrationCode.code)
            End If
        Catch ex As Exception
        End Try
    End Function

    Friend registrationCode As New RegCode

    ''' <summary>
    ''' 1 is the fallback if reading the assembly version throws. The Return replaces it otherwise.
    ''' getMinorVersionNumber falls back to 0 in the same way.
    ''' </summary>
    Public Function getMajorVersionNumber() As Integer
        Try
            getMajorVersionNumber = 1
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
        Catch ex As System.Exception
        End Try
    End Function

    Public Function getMinorVersionNumber() As Integer
        Try
            getMinorVersionNumber = 0
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns False if RegCode.isValidCode throws.
    ''' </summary>
    Public Function validateRegCode(ByVal name As String, ByVal code As String) As Boolean
        Try
            validateRegCode = False
            Return RegCode.isValidCode(name, code)
        Catch ex As System.Exception
        End Try
    End Function

    Public Sub saveLicenseInfo()
        Try
            Dim regOpt As RegistryKey
            ' Writing under LocalMachine can fail without elevated rights. That exception ends
            ' only this block, so the CurrentUser copy is still written.
            regOpt = Registry.LocalMachine.OpenSubKey("Software", True)
            regOpt = regOpt.CreateSubKey("VBdocman .NET")
            regOpt.SetValue("A", encodeRegistryEntry(licensedTo))
            regOpt = Registry.LocalMachine.OpenSubKey("Software", True)
            regOpt = regOpt.CreateSubKey("VBdocman .NET")
            regOpt.SetValue("B", encodeRegistryEntry(registrationCode.toString()))
        Catch ex As Exception
        End Try
        Try
            Dim regOpt As RegistryKey
            regOpt = Registry.CurrentUser.OpenSubKey("Software", True)
            regOpt = regOpt.CreateSubKey("VBdocman .NET")
            regOpt.SetValue("A", encodeRegistryEntry(licensedTo))
            regOpt = Registry.CurrentUser.OpenSubKey("Software", True)
            regOpt = regOpt.CreateSubKey("VBdocman .NET")
            regOpt.SetValue("B", encodeRegistryEntry(registrationCode.toString()))
        Catch ex As Exception
        End Try
    End Sub

    Public Sub loadLicenseInfo()
        ' Reset before reading, so a missing key leaves empty values, which isRegistered treats as
        ' unregistered.
        licensedTo = ""
        registrationCode = New RegCode
        registrationCode.code = ""
        Try
            Dim regOpt As RegistryKey
            Dim retStr As String
            regOpt = Registry.LocalMachine.OpenSubKey("Software")
            regOpt = regOpt.OpenSubKey("VBdocman .NET")
            retStr = regOpt.GetValue("A", "")
            licensedTo = decodeRegistryEntry(retStr)
            regOpt = Registry.LocalMachine.OpenSubKey("Software")
            regOpt = regOpt.OpenSubKey("VBdocman .NET")
            retStr = regOpt.GetValue("B", "")
            registrationCode = RegCode.fromString(decodeRegistryEntry(retStr))
        Catch ex As Exception
        End Try
        ' Read second, so values present under CurrentUser replace those from LocalMachine.
        Try
            Dim regOpt As RegistryKey
            Dim retStr As String
            regOpt = Registry.CurrentUser.OpenSubKey("Software")
            regOpt = regOpt.OpenSubKey("VBdocman .NET")
            retStr = regOpt.GetValue("A", "")
            licensedTo = decodeRegistryEntry(retStr)
            regOpt = Registry.CurrentUser.OpenSubKey("Software")
            regOpt = regOpt.OpenSubKey("VBdocman .NET")
            retStr = regOpt.GetValue("B", "")
            registrationCode = RegCode.fromString(decodeRegistryEntry(retStr))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The key's length sets how often its characters repeat across the text in encode and decode.
    ''' </summary>
    Private Function getCipherKey() As String
        Dim strTempCipherKey1 As String

        strTempCipherKey1 = "H"
        strTempCipherKey1 += "5"
        strTempCipherKey1 += "U"
        strTempCipherKey1 += "f"
        strTempCipherKey1 += "Q"
        strTempCipherKey1 += "+"
        Return strTempCipherKey1
    End Function

    ''' <summary>
    ''' Takes the MD5 of the string's UTF-16 bytes as Base64 and keeps the first six characters. MD5
    ''' always gives 16 bytes, which is 24 Base64 characters.
    ''' </summary>
    Private Function getStringHash(ByVal str As String) As String
        Dim utc As New System.Text.UnicodeEncoding
        Dim buffer As [Byte]() = utc.GetBytes(str)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim hash As [Byte]() = md5.ComputeHash(buffer)
        getStringHash = System.Convert.ToBase64String(hash)
        If Len(getStringHash) > 6 Then
            getStringHash = Left(getStringHash, 6)
        End If
        If Len(getStringHash) < 6 Then
            getStringHash = getStringHash.PadRight(6, System.Convert.ToChar("0"))
        End If
    End Function

    ''' <summary>
    ''' Appends the six-character hash as a check, then adds each key character's code in turn,
    ''' cycling through the key. Sums above 255 drop by 256, so a code of 250 plus a key code of 10
    ''' gives 4. The result is Base64 of the UTF-16 bytes.
    ''' </summary>
    Public Function encodeRegistryEntry(ByVal [entry] As String) As String
        entry += getStringHash(entry)
        Dim strCipherKey1 As String
        strCipherKey1 = getCipherKey()
        Dim strTemp1 As String
        strTemp1 = ""
        Dim intTemp1 As Integer
        Dim lngTemp1 As Integer
        Dim TempChar1 As Char, TempChar2 As Char
        For intTemp1 = 1 To Len([entry])
            TempChar1 = [entry].Chars(intTemp1 - 1)
            TempChar2 = strCipherKey1.Chars((intTemp1 - 1) Mod Len(strCipherKey1))
            lngTemp1 = AscW(TempChar1) + AscW(TempChar2)
            If lngTemp1 > 255 Then
                lngTemp1 = lngTemp1 - 256
            End If
            strTemp1 += ChrW(lngTemp1)
        Next intTemp1
        Dim utc As New System.Text.UnicodeEncoding
        strTemp1 = System.Convert.ToBase64String(utc.GetBytes(strTemp1))
        encodeRegistryEntry = strTemp1
    End Function


    ''' <summary>
    ''' Reverses encodeRegistryEntry by subtracting the key codes and adding 256 when a result is
    ''' negative. Empty input returns "" at once. Malformed Base64, or decoded text shorter than six
    ''' characters, throws, and the Try blocks in loadLicenseInfo catch that.
    ''' </summary>
    Public Function decodeRegistryEntry(ByVal [entry] As String) As String
        decodeRegistryEntry = ""
        If [entry] <> "" Then
            Dim strCipherKey1 As String
            Dim utc As New System.Text.UnicodeEncoding
            [entry] = utc.GetString(System.Convert.FromBase64String([entry]))
            strCipherKey1 = getCipherKey()
            Dim strTemp1 As String
            strTemp1 = ""
            Dim intTemp1 As Integer
            Dim lngTemp1 As Integer
            Dim TempChar1 As Char, TempChar2 As Char
            For intTemp1 = 1 To Len([entry])
                TempChar1 = [entry].Chars(intTemp1 - 1)
                TempChar2 = strCipherKey1.Chars((intTemp1 - 1) Mod Len(strCipherKey1))
                lngTemp1 = AscW(TempChar1) - AscW(TempChar2)
                If lngTemp1 < 0 Then
                    lngTemp1 = 256 + lngTemp1
                End If
                strTemp1 += ChrW(lngTemp1)
            Next intTemp1
            Dim strTest As String
            ' The last six characters must equal the hash of the rest. Otherwise the result stays
            ' "".
            strTest = getStringHash(Left(strTemp1, Len(strTemp1) - 6))
            If Right(strTemp1, 6) = strTest Then
                strTemp1 = Left(strTemp1, Len(strTemp1) - 6)
                decodeRegistryEntry = strTemp1
            End If
        End If
    End Function


    Public Sub loadAllLicenceInfo()
        startingDate = DateProcessor.loadStartingDate()
        lastUsedDate = DateProcessor.loadLastUsedDate()
        ' The count rises only when today is a later calendar date than the stored one. A second
        ' run on the same day, or a clock set back, leaves it unchanged.
        If DateTime.Now.Date.Subtract(lastUsedDate.dat.Date).Days > 0 Then
            lastUsedDate.count += 1
            lastUsedDate.dat = DateTime.Now
            DateProcessor.saveLastUsedDate(lastUsedDate)
        End If
        loadLicenseInfo()
    End Sub

    Friend Const trialPeriod As Integer = 14


    ''' <summary>
    ''' Registered users get False with no dialog. When unregistered and always is False, the dialog
    ''' appears only once getActualUsingDays exceeds trialPeriod, so 14 shows nothing and 15 warns.
    ''' The result is True if the dialog appeared and the user did not choose Yes, or still is not
    ''' registered after the register dialog.
    ''' </summary>
    Public Function warnTrial(Optional ByVal always As Boolean = False) As Boolean
        warnTrial = False
        If Not isRegistered() Then
            If Not always And DateProcessor.getActualUsingDays() <= trialPeriod Then
                Exit Function
            End If
            warnTrial = True
            Dim td As New TrialDlg
            Dim r As DialogResult
            r = td.ShowDialog()
            If r = DialogResult.Yes Then
                Dim rd As New RegisterDlg()
                rd.ShowDialog()
                warnTrial = Not isRegistered()
            End If
        End If
    End Function

    Public Function warnExpiredBeta() As Boolean
        warnExpiredBeta = False
    End Function
End Module
