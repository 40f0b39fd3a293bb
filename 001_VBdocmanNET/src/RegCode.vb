Friend Class RegCode

	Private Const CODE_LENGTH As Integer = 35

	Private cod As String
	Private dateIss As Date = Date.Now
	Private majVersionIss As Integer = 0
	Private minVersionIss As Integer = 0

	Public Property code() As String
		Get
			Return Me.cod
		End Get
		Set(ByVal Value As String)
			Me.cod = Value
		End Set
	End Property

	Public Property dateIssued() As Date
		Get
			Return Me.dateIss
		End Get
		Set(ByVal Value As Date)
			Me.dateIss = Value
		End Set
	End Property

	Public Property majorVersionIssued() As Integer
		Get
			Return Me.majVersionIss
		End Get
		Set(ByVal Value As Integer)
			Me.majVersionIss = Value
		End Set
	End Property

	Public Property minorVersionIssued() As Integer
		Get
			Return Me.minVersionIss
		End Get
		Set(ByVal Value As Integer)
			Me.minVersionIss = Value
		End Set
	End Property

	Public Overrides Function ToString() As String
		'Return the object in string format, so the
		'object cn be stored in the registry
		Return Me.code & dateIssued.ToShortDateString & _
				Format(Me.majorVersionIssued, "X2") & _
				Format(Me.minorVersionIssued, "X2")
	End Function

	Public Shared Function fromString(ByVal str As String) As RegCode
		'Static factory method, that returns an instance of RegCode from
		'the passed string
		Dim ret As RegCode
		Try
			ret = New RegCode
			'Extract minor version
			ret.minorVersionIssued = Convert.ToInt32(Right(str, 2), 16)
			str = Left(str, Len(str) - 2)
			'Extract major version
			ret.majorVersionIssued = Convert.ToInt32(Right(str, 2), 16)
			str = Left(str, Len(str) - 2)
			'Extranct code
			ret.code = Left(str, CODE_LENGTH)
			str = Mid(str, CODE_LENGTH + 1)
			'Extract date
			ret.dateIssued = Date.Parse(str)
		Catch exc As Exception
		End Try
		Return ret
	End Function

	Public Shared Function isValidCode(ByVal regName As String, ByVal regCode As String) As Boolean
		'Verify if regCode is valid for regName
		Return (regCode = generateCode(regName))
	End Function

	Public Shared Function generateCode(ByVal regName As String) As String
		'From regName generate the proper registration code
		'regName is suposed to be non blank here
		Dim ret As String
		Dim nameBytes() As Byte
		Dim md5Result() As Byte
		Dim md5Name As System.Security.Cryptography.MD5CryptoServiceProvider
		Dim convertBytes As New System.Text.UnicodeEncoding
		Dim exc As Exception
		Try
			'Initialize the result
			ret = ""
			'Before working on the string, remove leading or trailing blanks
			regName = Trim(regName)
			'Convert the string to uppercase, so that the code is case insensitive
			regName = regName.ToUpper
			'Make sure regName has at least 100 characters, padding right with '.'
			regName = regName.PadRight(100, Chr(46))
			'On regName apply a simple algorithm for encode
			regName = encodeStringSimply(regName)
			'Transform the name in a byte array
			nameBytes = convertBytes.GetBytes(regName)
			'Crypt name with MD5
			md5Name = New System.Security.Cryptography.MD5CryptoServiceProvider
			md5Result = md5Name.ComputeHash(nameBytes)
			'Transorm the code in an hex string
			ret = bytesToHexString(md5Result)
			'Take the first 4, 8 ten 12 bytes in the computed key and append them
			'as a dash was in the result string, so the final code is in the form of:
			'XXXXXXXX-XXXXXXXX-XXXXXXXX-XXXXXXXX
			ret = Mid(ret, 1, 8) & "-" & Mid(ret, 9, 8) & "-" & _
					Mid(ret, 17, 8) & "-" & Mid(ret, 25, 8)
		Catch exc
		End Try
		Return ret
	End Function

	Public Shared Function encodeStringSimply(ByVal entry As String) As String
		'This method encode entry just with a simple additive algorithm
		'This is not meant to encode the string in a safe way: the only
		'purpose is to mask registration name, so that in the final source
		'code doesn't appear in clear format, and also is not easy
		'to modify the source and replace the original value inserted
		'by the customer, so that the same registration code can be
		'used for different name
		Dim k As String										'Cipher key
		Dim res As String									'Final encoded string
		Dim i As Integer										'Looping variable
		Dim inchar As Char										'char to be added
		Dim outchar As Char									'output char
		Dim kchar As Char										'key char
		Dim l As Integer										'Intermediate result (addition)
		Dim convertBytes As New System.Text.UnicodeEncoding	'Conversion object
		'Initialize the result at empty string
		res = ""
		'Take the cipher key
		k = getCipherKey()
		'Outher for loop scan all the chars in the
		'input string
		For i = 1 To Len(entry)
			'Take two op chars
			inchar = entry(i - 1)
			kchar = k(((i - 1) Mod Len(k)))
			'Add them
			l = AscW(inchar) + AscW(kchar)
			If l > 255 Then
				l = l - 256
			End If
			outchar = ChrW(l)
			res &= outchar
		Next
		'res now holds a string encoded with the simple algoritm used
		'just to mask the name of the registered one in the source
		'The low code is no problem for this purpose
		'Also, by converting the practical result in Base64, we avoid
		'to have problems when compiling the source file (when containing
		'strange unicode characters)
		res = Convert.ToBase64String(convertBytes.GetBytes(res))
		Return res
	End Function

	Private Shared Function getCipherKey() As String
		'Return the cipher key used to encode the cleartext registration
		'name in the source code.
		Dim ret As String
		ret = "H"
		ret &= "5"
		ret &= "c"
		ret &= "f"
		ret &= "Q"
		ret &= "+"
		Return ret
	End Function

	Private Shared Function bytesToHexString(ByVal b() As Byte) As String
		'Convert array of byte into a single hexadecimal string
		'Loop var
		Dim i As Integer
		Dim ret As String
		'Initialize the return value
		ret = ""
		'Stuff the string with hex values
		For i = 0 To b.Length - 1
			ret &= Format(b(i), "X2")
		Next
		Return ret
	End Function
End Class
