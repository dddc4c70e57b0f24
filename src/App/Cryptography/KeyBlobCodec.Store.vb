Imports Mono.Security
Imports Mono.Security.Cryptography
Imports Mono.Security.X509
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace App.Cryptography
	Partial Friend Class KeyBlobCodec
		Implements ICloneable

		''' <summary>
		''' Iteration count for both the MAC and key encryption. It starts at DefaultIterationCount;
		''' reading a PFX that has MAC data replaces it with the stored count, or 1 when none is
		''' stored, so ToBytes and EncodeProtectedKey then reuse that count.
		''' </summary>
		Private _iterations As Integer

#Region "Store"

		''' <summary>
		''' Starts with no bags and no password, so ToBytes on a fresh instance writes an empty bag
		''' sequence and no MAC.
		''' </summary>
		Public Sub New()
			' Holds Bag objects in the order they were read or added, and ToBytes writes them back
			' in this same order.
			_entries = New ArrayList()
			_iterations = DefaultIterationCount
		End Sub

		''' <summary>
		''' Reading without a password leaves _password as Nothing, and that Nothing is what the MAC
		''' check and CipherStore receive.
		''' </summary>
		Public Sub New(ByVal data As Byte())
			Me.New(data, Nothing)
		End Sub

		''' <summary>
		''' Reads a PFX: version, the authenticated safe and an optional MAC, which is checked
		''' before any bag is read. Every bag of the plain and the password-encrypted contents is
		''' kept under its type identifier.
		''' </summary>
		Public Sub New(ByVal data As Byte(), ByVal password As String)
			' Runs the parameterless constructor first, so _entries exists and _iterations has its
			' default before any parsing.
			Me.New()
			' The password is kept as big-endian UTF-16 ending in one null character, cut to the
			' password limit's number of characters.
			If password IsNot Nothing Then
				Dim size As Integer = Math.Min(password.Length, GetPasswordLimit())
				' For "abc" with a limit above 3, size is 3 and the result is "abc" plus a null, 8
				' bytes. An empty password gives just the null, 2 bytes. A password that already
				' ends in a null, or one cut at the limit, gets no null added.
				If size < GetPasswordLimit() AndAlso (size = 0 OrElse password(size - 1) <> ChrW(0)) Then
					_password = Encoding.BigEndianUnicode.GetBytes(password.Substring(0, size) & ChrW(0))
				Else
					_password = Encoding.BigEndianUnicode.GetBytes(password.Substring(0, size))
				End If
			End If
			' The PFX is a SEQUENCE of version, authenticated safe and optional MAC data; element
			' 0, the version, is not read.
			Dim pfx As New ASN1(data)
			Dim authSafe As New PKCS7.ContentInfo(pfx(1).GetBytes())
			' These exact octet-string bytes are both what the MAC covers and what is parsed into
			' safes below.
			Dim safeData As Byte() = authSafe.Content(0).Value
			If pfx.Count > 2 Then
				Dim macData As ASN1 = pfx(2)
				' PKCS#12 treats the iteration count as 1 when the MAC data has no third element.
				_iterations = 1
				If macData.Count > 2 Then
					_iterations = GetInt32(macData(2))
				End If
				' macData(0) is the DigestInfo: its element 0 is the algorithm and element 1 the
				' digest. macData(1) is the salt.
				Dim expected As Byte() = macData(0)(1).Value
				' On a mismatch the constructor throws before any bag has been added.
				If Not BytesEqual(expected, ComputeMac(_password, macData(1).Value, _iterations, safeData)) Then
					Throw New CryptographicException()
				End If
			End If
			Dim safes As New ASN1(safeData)
			For i As Integer = 0 To safes.Count - 1
				Dim safe As New PKCS7.ContentInfo(safes(i).GetBytes())
				Dim bags As ASN1 = Nothing
				' Plain data holds the bag sequence directly in its octet string. Encrypted data
				' is first decrypted with the password through a Mono.Security store.
				If safe.ContentType = PKCS7.Oid.data Then
					bags = New ASN1(safe.Content(0).Value)
				ElseIf safe.ContentType = PKCS7.Oid.encryptedData Then
					bags = New ASN1(CipherStore().Decrypt(New PKCS7.EncryptedData(safe.Content(0).GetBytes())))
				End If
				' Any other content type leaves bags as Nothing. The upper bound is then -1, so
				' the loop body never runs and that content is skipped.
				For j As Integer = 0 To If(bags Is Nothing, 0, bags.Count) - 1
					Dim bagElement As ASN1 = bags(j)
					' Element 0 of each SafeBag is its bag type OID. The whole element is kept so
					' that ToBytes can write it back unchanged.
					AddListItem(_entries, New Bag(ASN1Convert.ToOid(bagElement(0)), bagElement))
				Next
			Next
		End Sub

		''' <summary>
		''' Writes every bag, in order, into one plain content, and adds the MAC when a password is
		''' set.
		''' </summary>
		Public Function ToBytes() As Byte()
			' In the elements built below, tag 48 is a SEQUENCE, 4 an OCTET STRING, 2 an INTEGER
			' and 5 a NULL.
			Dim bags As New ASN1(CByte(48))
			For Each bag As Bag In _entries
				bags.Add(bag.Element)
			Next
			Dim safe As New PKCS7.ContentInfo()
			safe.ContentType = PKCS7.Oid.data
			' Only one plain content is written, so bags that were read from an encrypted content
			' come back inside plain data.
			safe.Content.Add(New ASN1(CByte(4), bags.GetBytes()))
			Dim safes As New ASN1(CByte(48))
			' safes is encoded here and again for the MAC. Both encodings give the bytes that the
			' reader MACs as safeData.
			safes.Add(GetAsn(safe))
			Dim authSafe As New PKCS7.ContentInfo()
			authSafe.ContentType = PKCS7.Oid.data
			authSafe.Content.Add(New ASN1(CByte(4), safes.GetBytes()))
			Dim pfx As New ASN1(CByte(48))
			' PFX version 3.
			pfx.Add(New ASN1(CByte(2), New Byte() {3}))
			pfx.Add(GetAsn(authSafe))
			If _password IsNot Nothing Then
				' A fresh 20-byte random salt is drawn on each call, so two ToBytes calls on the
				' same instance give different MACs and different output.
				Dim salt As Byte() = New Byte(19) {}
				RandomNumberGenerator.Create().GetBytes(salt)
				Dim macValue As Byte() = ComputeMac(_password, salt, _iterations, safes.GetBytes())
				Dim algorithm As New ASN1(CByte(48))
				' The MAC algorithm is identified by SHA-1's OID, looked up through CryptoConfig
				' from the SHA1 type name, and is followed by a NULL parameter.
				algorithm.Add(ASN1Convert.FromOid(CryptoConfig.MapNameToOID(GetType(SHA1).Name)))
				algorithm.Add(New ASN1(CByte(5)))
				Dim mac As New ASN1(CByte(48))
				mac.Add(algorithm)
				mac.Add(New ASN1(CByte(4), macValue))
				Dim macData As New ASN1(CByte(48))
				macData.Add(mac)
				macData.Add(New ASN1(CByte(4), salt))
				' Written last, so the reader finds the count as macData(2).
				macData.Add(ASN1Convert.FromInt32(_iterations))
				pfx.Add(macData)
			End If
			Return pfx.GetBytes()
		End Function

		''' <summary>A Mono.Security store holding only this password, for its ciphers.</summary>
		Private Function CipherStore() As PKCS12
			' A new store is built on every call, so the password is the only thing shared between
			' cipher operations.
			Dim store As New PKCS12()
			If _password IsNot Nothing Then
				' Turns the kept bytes back into a string, including any null character the
				' constructor added.
				store.Password = Encoding.BigEndianUnicode.GetString(_password)
			End If
			Return store
		End Function

		''' <summary>
		''' Uses the caller's algorithm, salt and count rather than _iterations.
		''' </summary>
		Private Function Decrypt(ByVal algorithmOid As String, ByVal salt As Byte(), ByVal iterations As Integer, ByVal data As Byte()) As Byte()
			Return CipherStore().Decrypt(algorithmOid, salt, iterations, data)
		End Function

		''' <summary>
		''' The plain bag of EncodePrivateKey with its key info encrypted under the password and
		''' the instance's iteration count (three-key triple DES); its attributes are kept.
		''' </summary>
		Private Function EncodeProtectedKey(ByVal key As AsymmetricAlgorithm, ByVal attributes As IDictionary) As ASN1
			' plain is a SafeBag. Element 1 is the [0] wrapper whose value is the key info, and
			' element 2, when present, holds the attributes.
			Dim plain As ASN1 = EncodePrivateKey(key, attributes)
			Dim info As New PKCS8.EncryptedPrivateKeyInfo()
			info.Algorithm = PKCS12.pbeWithSHAAnd3KeyTripleDESCBC
			info.IterationCount = _iterations
			' Only the key info bytes inside the wrapper are encrypted. The salt is read from info
			' itself, the same object whose GetBytes result is stored below.
			info.EncryptedData = CipherStore().Encrypt(info.Algorithm, info.Salt, _iterations, plain(1).Value)
			' Tag 160 is the context-specific constructed [0] that wraps a SafeBag value.
			Dim bagValue As New ASN1(CByte(160))
			bagValue.Add(New ASN1(info.GetBytes()))
			' The same bag type AddEncryptedKey files the result under.
			Dim safeBag As New ASN1(CByte(48))
			safeBag.Add(CreateOid(Messages.StringDecoder.GetString(30980)))
			safeBag.Add(bagValue)
			' Three elements mean the plain bag carried attributes, and they are copied as they
			' are.
			If plain.Count = 3 Then
				safeBag.Add(plain(2))
			End If
			Return safeBag
		End Function

		''' <summary>
		''' Returns the default count, or the count read from the MAC data.
		''' </summary>
		Public Function GetIterations() As Integer
			Return _iterations
		End Function

#End Region

#Region "Helpers"

		''' <summary>
		''' These helpers take Object and cast it. An argument of the wrong type throws
		''' InvalidCastException at run time.
		''' </summary>
		Friend Shared Function GetListCount(ByVal list As Object) As Integer
			Return CType(list, ArrayList).Count
		End Function

		Friend Shared Function GetListItem(ByVal list As Object, ByVal index As Integer) As Object
			Return CType(list, ArrayList)(index)
		End Function

		Friend Shared Sub AddListItem(ByVal list As Object, ByVal item As Object)
			CType(list, ArrayList).Add(item)
		End Sub

		Friend Shared Sub RemoveListItem(ByVal list As Object, ByVal index As Integer)
			CType(list, ArrayList).RemoveAt(index)
		End Sub

		Friend Shared Function GetListEnumerator(ByVal list As Object) As IEnumerator
			Return CType(list, ArrayList).GetEnumerator()
		End Function

		Friend Shared Function GetDictionaryEnumerator(ByVal dictionary As Object) As IDictionaryEnumerator
			Return CType(dictionary, IDictionary).GetEnumerator()
		End Function

		Friend Shared Function GetEntryKey(ByVal entries As Object) As Object
			Return CType(entries, IDictionaryEnumerator).Key
		End Function

		Friend Shared Function GetEntryValue(ByVal entries As Object) As Object
			Return CType(entries, IDictionaryEnumerator).Value
		End Function

		Friend Shared Function MoveNext(ByVal enumerator As Object) As Boolean
			Return CType(enumerator, IEnumerator).MoveNext()
		End Function

		Friend Shared Function GetCurrent(ByVal enumerator As Object) As Object
			Return CType(enumerator, IEnumerator).Current
		End Function

		Friend Shared Function LookupValue(ByVal dictionary As Object, ByVal key As Object) As Object
			Return CType(dictionary, IDictionary)(key)
		End Function

		Friend Shared Sub StoreValue(ByVal dictionary As Object, ByVal key As Object, ByVal value As Object)
			CType(dictionary, IDictionary)(key) = value
		End Sub

		Friend Shared Sub DisposeObject(ByVal value As Object)
			CType(value, IDisposable).Dispose()
		End Sub

		''' <summary>
		''' The shared String.Equals treats two Nothing values as equal, and Nothing against any
		''' string as unequal.
		''' </summary>
		Friend Shared Function StringsEqual(ByVal first As Object, ByVal second As Object) As Boolean
			Return String.Equals(DirectCast(first, String), DirectCast(second, String))
		End Function

		''' <summary>
		''' Equal only with the same length and the same bytes in the same order; Nothing on either
		''' side makes SequenceEqual throw ArgumentNullException.
		''' </summary>
		Friend Shared Function BytesEqual(ByVal first As Object, ByVal second As Object) As Boolean
			Return CType(first, Byte()).SequenceEqual(CType(second, Byte()))
		End Function

		Friend Shared Function GetBagId(ByVal bag As Object) As Object
			Return CType(bag, Bag).BagId
		End Function

		Friend Shared Function GetElement(ByVal bag As Object) As ASN1
			Return CType(bag, Bag).Element
		End Function

		Friend Shared Function CreateOid(ByVal oid As Object) As ASN1
			Return ASN1Convert.FromOid(DirectCast(oid, String))
		End Function

		Friend Shared Sub AddElement(ByVal parent As Object, ByVal child As Object)
			CType(parent, ASN1).Add(CType(child, ASN1))
		End Sub

		Friend Shared Sub SetValue(ByVal element As Object, ByVal data As Object)
			CType(element, ASN1).Value = CType(data, Byte())
		End Sub

		Friend Shared Function GetRawData(ByVal entry As Object) As Byte()
			Return CType(entry, Entry).RawData
		End Function

		Friend Shared Function GetBytes(ByVal keyInfo As PKCS8.PrivateKeyInfo) As Byte()
			Return keyInfo.GetBytes()
		End Function

		Friend Shared Sub SetAlgorithm(ByVal keyInfo As Object, ByVal oid As Object)
			CType(keyInfo, PKCS8.PrivateKeyInfo).Algorithm = DirectCast(oid, String)
		End Sub

		Friend Shared Sub SetPrivateKey(ByVal keyInfo As Object, ByVal key As Object)
			CType(keyInfo, PKCS8.PrivateKeyInfo).PrivateKey = CType(key, Byte())
		End Sub

		Friend Shared Function GetPrivateKey(ByVal keyInfo As Object) As Byte()
			Return CType(keyInfo, PKCS8.PrivateKeyInfo).PrivateKey
		End Function

		Friend Shared Function GetAlgorithm(ByVal document As Object) As String
			Return CType(document, PKCS8.EncryptedPrivateKeyInfo).Algorithm
		End Function

		Friend Shared Function GetSalt(ByVal document As Object) As Byte()
			Return CType(document, PKCS8.EncryptedPrivateKeyInfo).Salt
		End Function

		Friend Shared Function GetIterationCount(ByVal document As Object) As Integer
			Return CType(document, PKCS8.EncryptedPrivateKeyInfo).IterationCount
		End Function

		Friend Shared Function GetEncryptedData(ByVal document As Object) As Byte()
			Return CType(document, PKCS8.EncryptedPrivateKeyInfo).EncryptedData
		End Function

		Friend Shared Sub SetContentType(ByVal content As Object, ByVal oid As Object)
			CType(content, PKCS7.ContentInfo).ContentType = DirectCast(oid, String)
		End Sub

		Friend Shared Function GetAsn(ByVal content As Object) As ASN1
			Return CType(content, PKCS7.ContentInfo).ASN1
		End Function

		Friend Shared Function EncodeRsaKey(ByVal key As RSA) As Byte()
			Return PKCS8.PrivateKeyInfo.Encode(key)
		End Function

		Friend Shared Function EncodeDsaKey(ByVal key As DSA) As Byte()
			Return PKCS8.PrivateKeyInfo.Encode(key)
		End Function

		Friend Shared Function DecodeRsa(ByVal keyData As Object) As RSA
			Return PKCS8.PrivateKeyInfo.DecodeRSA(CType(keyData, Byte()))
		End Function

		''' <summary>
		''' DSA PKCS#8 key data carries only the private value, so the domain parameters come from
		''' the caller.
		''' </summary>
		Friend Shared Function DecodeDsa(ByVal keyData As Object, ByVal parameters As DSAParameters) As DSA
			Return PKCS8.PrivateKeyInfo.DecodeDSA(CType(keyData, Byte()), parameters)
		End Function

		Friend Shared Function GetKeySize(ByVal key As Object) As Integer
			Return CType(key, AsymmetricAlgorithm).KeySize
		End Function

		''' <summary>
		''' With includePrivate False, only the public parts are written.
		''' </summary>
		Friend Shared Function ToXml(ByVal key As Object, ByVal includePrivate As Boolean) As Object
			Return CType(key, AsymmetricAlgorithm).ToXmlString(includePrivate)
		End Function

		Friend Shared Sub SetHashName(ByVal setup As Object, ByVal name As Object)
			CType(setup, PKCS12.DeriveBytes).HashName = DirectCast(name, String)
		End Sub

		Friend Shared Sub SetPassword(ByVal setup As Object, ByVal password As Object)
			CType(setup, PKCS12.DeriveBytes).Password = CType(password, Byte())
		End Sub

		Friend Shared Sub SetSalt(ByVal setup As Object, ByVal salt As Object)
			CType(setup, PKCS12.DeriveBytes).Salt = CType(salt, Byte())
		End Sub

		Friend Shared Sub SetIterationCount(ByVal setup As Object, ByVal count As Integer)
			CType(setup, PKCS12.DeriveBytes).IterationCount = count
		End Sub

		Friend Shared Function DeriveMacKey(ByVal setup As Object, ByVal size As Integer) As Object
			Return CType(setup, PKCS12.DeriveBytes).DeriveMAC(size)
		End Function

		''' <summary>
		''' A new HMACSHA1 starts with a random key, so SetKey has to run before ComputeHash gives a
		''' usable MAC.
		''' </summary>
		Friend Shared Function CreateHmac() As HMACSHA1
			Return New HMACSHA1()
		End Function

		Friend Shared Sub SetKey(ByVal hmac As Object, ByVal key As Object)
			CType(hmac, HMAC).Key = CType(key, Byte())
		End Sub

		Friend Shared Function ComputeHash(ByVal hmac As Object, ByVal data As Object, ByVal offset As Integer, ByVal count As Integer) As Byte()
			Return CType(hmac, HMAC).ComputeHash(CType(data, Byte()), offset, count)
		End Function

		Friend Shared Function DecodeString(ByVal encoding As Object, ByVal data As Object) As String
			Return CType(encoding, Encoding).GetString(CType(data, Byte()))
		End Function

		''' <summary>
		''' Lets shared code set the private count on any instance passed in.
		''' </summary>
		Friend Shared Sub SetIterations(ByVal codec As Object, ByVal count As Integer)
			CType(codec, KeyBlobCodec)._iterations = count
		End Sub

		''' <summary>
		''' Creates the file, or truncates it if it already exists.
		''' </summary>
		Friend Shared Function CreateFile(ByVal fileName As Object) As FileStream
			Return File.Create(DirectCast(fileName, String))
		End Function

		Friend Shared Function OpenFile(ByVal fileName As Object) As FileStream
			' Opens read-only and lets others read at the same time. A missing file throws instead
			' of being created.
			Return File.Open(DirectCast(fileName, String), FileMode.Open, FileAccess.Read, FileShare.Read)
		End Function

		''' <summary>
		''' A stream longer than Integer.MaxValue bytes makes CInt throw OverflowException.
		''' </summary>
		Friend Shared Function GetLength(ByVal stream As Object) As Integer
			Return CInt(CType(stream, Stream).Length)
		End Function

		''' <summary>
		''' Returns the number of bytes actually read, which can be less than count. A result of 0
		''' means the end of the stream.
		''' </summary>
		Friend Shared Function ReadStream(ByVal stream As Object, ByVal buffer As Object, ByVal offset As Integer, ByVal count As Integer) As Integer
			Return CType(stream, Stream).Read(CType(buffer, Byte()), offset, count)
		End Function

		Friend Shared Sub WriteStream(ByVal stream As Object, ByVal buffer As Object, ByVal offset As Integer, ByVal count As Integer)
			CType(stream, Stream).Write(CType(buffer, Byte()), offset, count)
		End Sub

		Friend Shared Sub FlushStream(ByVal stream As Object)
			CType(stream, Stream).Flush()
		End Sub

		''' <summary>
		''' Closing also releases the underlying handle.
		''' </summary>
		Friend Shared Sub CloseStream(ByVal stream As Object)
			CType(stream, Stream).Close()
		End Sub

#End Region

	End Class
End Namespace
