' Reads the attributes stored with key and certificate bags, writes the encoded store to files and
' reads it back, copies instances, and manages a password length limit that every instance shares.
' Both attribute lookups walk _entries and decode each matching bag with the Mono.Security PKCS#7
' or PKCS#8 readers. Each decoded item is compared with the caller's key or certificate. On a
' match, the bag's optional third ASN.1 element becomes a dictionary that maps OID strings to
' lists of value bytes. Saving goes through ToBytes, and loading hands the raw file bytes to a
' constructor, with or without a password.
Imports Mono.Security
Imports Mono.Security.Cryptography
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace App.Cryptography
	Partial Friend Class KeyBlobCodec
		Implements ICloneable

		Private Shared DefaultIterationCount As Integer
		''' <summary>
		''' Clone decodes this as big-endian UTF-16, so it has to hold the password in that
		''' encoding.
		''' </summary>
		Private _password As Byte()
		''' <summary>
		''' Shared by all instances, so a call to SetPasswordLimit changes the limit for every codec
		''' in the process.
		''' </summary>
		Private Shared _passwordLimit As Integer

		''' <summary>
		''' Runs once, before any shared member or instance is used, so both shared fields hold
		''' their values from the start.
		''' </summary>
		Shared Sub New()
			DefaultIterationCount = 2000
			' Starts at Integer.MaxValue and stays there until SetPasswordLimit lowers it.
			_passwordLimit = Integer.MaxValue
		End Sub

#Region "Keys"

		''' <summary>
		''' Builds a new Hashtable on each call and fills it from every bag whose decoded key
		''' matches the given key. A key that matches no bag yields an empty dictionary.
		''' </summary>
		Public Function GetKeyAttributes(ByVal key As AsymmetricAlgorithm) As IDictionary
			Dim result As IDictionary = New Hashtable()
			Dim enumerator As IEnumerator = GetListEnumerator(_entries)
			Try
				While MoveNext(enumerator)
					Dim bag As Bag = CType(GetCurrent(enumerator), Bag)
					' Bags whose id matches neither of these two ids are skipped entirely.
					If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31708)) OrElse StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31764)) Then
						Dim bagValue As ASN1 = GetElement(bag)
						Dim keyData As ASN1 = GetItem(bagValue, 1)
						Dim foundKey As AsymmetricAlgorithm = Nothing
						' Splits the work into a plain key-info path and an encrypted path. A bag
						' that passed the outer check but matches neither id leaves foundKey
						' Nothing and adds nothing.
						If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31820)) Then
							Dim reader As New PKCS8.PrivateKeyInfo(GetBytes(keyData))
							Dim privateKey As Byte() = GetPrivateKey(reader)
							' The first byte picks the builder: 2 goes to DecodeDsa and 48 to
							' DecodeRsa. Any other value leaves foundKey Nothing, so the entry
							' fails the check below.
							Dim keyType As Byte = privateKey(0)
							If keyType = 2 Then
								Dim dsaParams As New DSAParameters()
								foundKey = DecodeDsa(privateKey, dsaParams)
							ElseIf keyType = 48 Then
								foundKey = DecodeRsa(privateKey)
							End If
							' Wipes the extracted key bytes right after the key object is built,
							' so they do not stay in memory.
							ClearBuffer(privateKey, 0, privateKey.Length)
						ElseIf StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31876)) Then
							Dim document As New PKCS8.EncryptedPrivateKeyInfo(GetBytes(keyData))
							' The algorithm, salt, iteration count and ciphertext all come from
							' the encrypted document itself, so each bag can use its own settings.
							Dim decrypted As Byte() = Decrypt(GetAlgorithm(document), GetSalt(document), GetIterationCount(document), GetEncryptedData(document))
							Dim reader As New PKCS8.PrivateKeyInfo(decrypted)
							Dim privateKey As Byte() = GetPrivateKey(reader)
							' Uses the same first-byte dispatch as the plain path.
							Dim keyType As Byte = privateKey(0)
							If keyType = 2 Then
								Dim dsaParams As New DSAParameters()
								foundKey = DecodeDsa(privateKey, dsaParams)
							ElseIf keyType = 48 Then
								foundKey = DecodeRsa(privateKey)
							End If
							ClearBuffer(privateKey, 0, privateKey.Length)
							' Both the decrypted key info and the key taken from it are zeroed.
							ClearBuffer(decrypted, 0, decrypted.Length)
						End If

						If foundKey IsNot Nothing AndAlso KeysEqual(foundKey, key) Then
							' Only a three-element bag value carries attributes. With two
							' elements, a matching key contributes nothing. With three, an
							' attribute holding two values adds one entry whose list has two byte
							' arrays.
							If GetCount(bagValue) = 3 Then
								Dim attributes As ASN1 = GetItem(bagValue, 2)
								Dim i As Integer = 0
								While i < GetCount(attributes)
									Dim attribute As ASN1 = GetItem(attributes, i)
									Dim typeElement As ASN1 = GetItem(attribute, 0)
									' ASN1Convert.ToOid turns the type element into a dotted OID
									' string, which becomes the dictionary key.
									Dim attributeName As String = ResolveString(typeElement)
									Dim values As New ArrayList()
									Dim valueSet As ASN1 = GetItem(attribute, 1)
									Dim j As Integer = 0
									While j < GetCount(valueSet)
										Dim valueElement As ASN1 = GetItem(valueSet, j)
										' ASN1.Value gives the content bytes of each value,
										' without its tag and length.
										AddListItem(values, GetBytes(valueElement))
										j += 1
									End While
									StoreValue(result, attributeName, values)
									i += 1
								End While
							End If
						End If
					End If
				End While
			Finally
				' Only enumerators that implement IDisposable are disposed.
				Dim disposable As IDisposable = TryCast(enumerator, IDisposable)
				If disposable IsNot Nothing Then
					DisposeObject(disposable)
				End If
			End Try
			Return result
		End Function

		''' <summary>
		''' Matches certificates by their raw encoding rather than by object identity, then gathers
		''' attributes the same way GetKeyAttributes does.
		''' </summary>
		Public Function GetCertificateAttributes(ByVal certificate As Entry) As IDictionary
			Dim result As IDictionary = New Hashtable()
			Dim enumerator As IEnumerator = GetListEnumerator(_entries)
			Try
				While MoveNext(enumerator)
					Dim bag As Bag = CType(GetCurrent(enumerator), Bag)
					If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31932)) Then
						Dim bagValue As ASN1 = GetElement(bag)
						Dim certData As ASN1 = GetItem(bagValue, 1)
						Dim writer As New PKCS7.ContentInfo(GetBytes(certData))
						' The certificate is rebuilt from the value bytes of the first item in the
						' PKCS#7 content.
						Dim bagEntry As New Entry(GetBytes(GetItem(GetRawItems(writer), 0)))
						' Compares the full raw encodings byte by byte, so two certificates with
						' the same subject but different bytes do not match.
						If BytesEqual(GetRawData(certificate), GetRawData(bagEntry)) Then
							If GetCount(bagValue) = 3 Then
								Dim attributes As ASN1 = GetItem(bagValue, 2)
								Dim i As Integer = 0
								While i < GetCount(attributes)
									Dim attribute As ASN1 = GetItem(attributes, i)
									Dim typeElement As ASN1 = GetItem(attribute, 0)
									Dim attributeName As String = ResolveString(typeElement)
									Dim values As New ArrayList()
									Dim valueSet As ASN1 = GetItem(attribute, 1)
									Dim j As Integer = 0
									While j < GetCount(valueSet)
										Dim valueElement As ASN1 = GetItem(valueSet, j)
										AddListItem(values, GetBytes(valueElement))
										j += 1
									End While
									StoreValue(result, attributeName, values)
									i += 1
								End While
							End If
						End If
					End If
				End While
			Finally
				Dim disposable As IDisposable = TryCast(enumerator, IDisposable)
				If disposable IsNot Nothing Then
					DisposeObject(disposable)
				End If
			End Try
			Return result
		End Function

#End Region

#Region "File"

		''' <summary>
		''' A null name throws before any file is created.
		''' </summary>
		Public Sub SaveToFile(ByVal fileName As String)
			If fileName Is Nothing Then
				Throw New ArgumentNullException(Messages.StringDecoder.GetString(31988))
			End If
			Dim stream As FileStream = CreateFile(fileName)
			Try
				Dim data As Byte() = ToBytes()
				WriteStream(stream, data, 0, data.Length)
				FlushStream(stream)
				' Flushes and closes explicitly. The Finally block still disposes the stream if
				' writing throws.
				CloseStream(stream)
			Finally
				If stream IsNot Nothing Then
					DisposeObject(stream)
				End If
			End Try
		End Sub

		Private Shared Function ReadFileBytes(ByVal fileName As String) As Byte()
			Dim data As Byte() = Nothing
			Dim stream As FileStream = OpenFile(fileName)
			Try
				' The buffer is sized from the stream length, so an empty file gives New Byte(-1)
				' {}, which is a zero-length array.
				data = New Byte(GetLength(stream) - 1) {}
				ReadStream(stream, data, 0, data.Length)
				CloseStream(stream)
			Finally
				If stream IsNot Nothing Then
					DisposeObject(stream)
				End If
			End Try
			Return data
		End Function

		Public Shared Function LoadFromFile(ByVal fileName As String) As KeyBlobCodec
			If fileName Is Nothing Then
				Throw New ArgumentNullException(Messages.StringDecoder.GetString(32104))
			End If
			' Builds the codec without a password.
			Return New KeyBlobCodec(ReadFileBytes(fileName))
		End Function

		Public Shared Function LoadFromFileWithPassword(ByVal fileName As String, ByVal password As String) As KeyBlobCodec
			If fileName Is Nothing Then
				Throw New ArgumentNullException(Messages.StringDecoder.GetString(32124))
			End If
			' The password goes to the constructor as given; only the file name is checked for
			' null.
			Return New KeyBlobCodec(ReadFileBytes(fileName), password)
		End Function

#End Region

#Region "Clone"

		Public Function Clone() As Object Implements ICloneable.Clone
			Dim copy As KeyBlobCodec = Nothing
			' The password is recovered by decoding _password as big-endian UTF-16. With no
			' stored value, the copy is built without a password.
			If _password IsNot Nothing Then
				copy = New KeyBlobCodec(ToBytes(), DecodeString(GetBigEndianEncoding(), _password))
			Else
				copy = New KeyBlobCodec(ToBytes())
			End If
			' Copies this instance's iteration setting onto the clone after construction,
			' replacing whatever value the constructor left there.
			SetIterations(copy, GetIterations())
			Return copy
		End Function

#End Region

#Region "Password limit"

		Public Shared Function GetPasswordLimit() As Integer
			Return _passwordLimit
		End Function

		''' <summary>
		''' No upper bound is checked; any value from MinimumPasswordLimit up to Integer.MaxValue is
		''' stored.
		''' </summary>
		Public Shared Sub SetPasswordLimit(ByVal value As Integer)
			' Values below MinimumPasswordLimit throw, and _passwordLimit keeps its previous
			' value.
			If value < MinimumPasswordLimit Then
				Throw New ArgumentOutOfRangeException(Messages.StringDecoder.GetString(32008))
			End If
			_passwordLimit = value
		End Sub

#End Region

#Region "Helpers"

		Friend Shared Function ReadByteValue(ByVal element As Object) As Byte
			Return CType(element, ASN1).Tag
		End Function

		Friend Shared Function GetItem(ByVal element As Object, ByVal index As Integer) As ASN1
			Return CType(element, ASN1)(index)
		End Function

		Friend Shared Function GetPayload(ByVal writer As Object) As Object
			' Returns only the first item of the content, unlike GetRawItems, which returns the
			' whole content.
			Return CType(writer, PKCS7.ContentInfo).Content(0)
		End Function

		Friend Shared Function IsNotEqual(ByVal first As Object, ByVal second As Object) As Boolean
			' Uses an ordinal comparison, and two Nothing values count as equal, so the result is
			' False for them.
			Return Not String.Equals(DirectCast(first, String), DirectCast(second, String))
		End Function

		Friend Shared Function GetCount(ByVal element As Object) As Integer
			Return CType(element, ASN1).Count
		End Function

		Friend Shared Function ResolveString(ByVal element As Object) As String
			' Fails with a cast error if the element is not an ASN1 object, like the other helpers
			' here.
			Return ASN1Convert.ToOid(CType(element, ASN1))
		End Function

		Friend Shared Function GetBytes(ByVal element As Object) As Byte()
			Return CType(element, ASN1).Value
		End Function

		Friend Shared Function GetInt32(ByVal element As Object) As Integer
			Return ASN1Convert.ToInt32(CType(element, ASN1))
		End Function

		Friend Shared Function GetRawItems(ByVal writer As Object) As Object
			Return CType(writer, PKCS7.ContentInfo).Content
		End Function

		Friend Shared Function InternString(ByVal text As Object) As Object
			' Returns the interned instance, or Nothing when the text has not been interned.
			Return String.IsInterned(DirectCast(text, String))
		End Function

		Friend Shared Sub ClearBuffer(ByVal buffer As Object, ByVal index As Integer, ByVal length As Integer)
			Array.Clear(CType(buffer, Array), index, length)
		End Sub

		Friend Shared Function GetStringLength(ByVal text As Object) As Integer
			Return DirectCast(text, String).Length
		End Function

		Friend Shared Function GetCharAt(ByVal text As Object, ByVal index As Integer) As Char
			Return DirectCast(text, String).Chars(index)
		End Function

		Friend Shared Function GetBigEndianEncoding() As Object
			Return Encoding.BigEndianUnicode
		End Function

#End Region

	End Class

End Namespace
