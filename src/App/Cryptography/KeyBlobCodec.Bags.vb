' Keeps an ordered list of bags holding certificates and private keys, and adds or removes entries
' in it. Each add scans the list for a bag of the matching id whose key equals the given key. It
' decodes the stored key first, and for the encrypted kind decrypts it before that. A new bag is
' appended only when no match is found. Each remove finds the first match the same way and deletes
' it by index. The two changed flags record which kind of bag a call modified, are set only when
' the list actually changes, and are never cleared here.
Imports Mono.Security
Imports Mono.Security.Cryptography
Imports System.Security.Cryptography

Namespace App.Cryptography

	Friend Partial Class KeyBlobCodec
		Implements ICloneable

		''' <summary>
		''' Set by AddKey, AddEncryptedKey and RemoveEncryptedKey only when a key bag was appended
		''' or removed.
		''' </summary>
		Private _keyBagsChanged As Boolean
		''' <summary>
		''' Set by RemoveCertificate only when a certificate bag was removed.
		''' </summary>
		Private _certificateBagsChanged As Boolean
		''' <summary>
		''' Holds Bag objects in insertion order. Every scan below walks it by index and stops at
		''' the first match, so later duplicates are left untouched.
		''' </summary>
		Private _entries As ArrayList

		''' <summary>
		''' Removes at most one certificate entry: the first whose data equals the given entry and,
		''' when attributes are given, whose stored attributes also match. _certificateBagsChanged is
		''' set only when an entry was removed.
		''' </summary>
		Public Sub RemoveCertificate(entry As Entry, attributes As IDictionary)
			' -1 means no match yet, and the loop ends as soon as a matching index is recorded.
			Dim index As Integer = -1
			Dim i As Integer = 0
			While index = -1 AndAlso i < GetListCount(_entries)
				Dim bag As Bag = DirectCast(GetListItem(_entries, i), Bag)
				If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(30812)) Then
					Dim element As ASN1 = GetElement(bag)
					' Item 1 of the bag element holds the content info whose first item is the
					' certificate data compared below.
					Dim value As ASN1 = GetItem(element, 1)
					Dim writer As New PKCS7.ContentInfo(GetBytes(value))
					Dim other As New Entry(GetBytes(GetItem(GetRawItems(writer), 0)))
					If BytesEqual(GetRawData(entry), GetRawData(other)) Then
						If attributes IsNot Nothing Then
							' When attributes are given, a bag whose element lacks a third item
							' (its attribute set) can never match.
							If GetCount(element) = 3 Then
								Dim entryAttributes As ASN1 = GetItem(element, 2)
								Dim attributesFound As Integer = 0
								Dim j As Integer = 0
								' A stored attribute counts as found only if the dictionary has a
								' list for its OID with the same number of values, and every value
								' equals the expected one at the same position. Dictionary keys
								' absent from the bag are ignored.
								While j < GetCount(entryAttributes)
									Dim attribute As ASN1 = GetItem(entryAttributes, j)
									Dim attributeId As ASN1 = GetItem(attribute, 0)
									Dim oid As String = ResolveString(attributeId)
									Dim expectedValues As ArrayList = DirectCast(LookupValue(attributes, oid), ArrayList)
									If expectedValues IsNot Nothing Then
										Dim attributeValues As ASN1 = GetItem(attribute, 1)
										If GetListCount(expectedValues) = GetCount(attributeValues) Then
											Dim valuesFound As Integer = 0
											Dim k As Integer = 0
											While k < GetCount(attributeValues)
												Dim attributeValue As ASN1 = GetItem(attributeValues, k)
												Dim expected As Byte() = DirectCast(GetListItem(expectedValues, k), Byte())
												If BytesEqual(expected, GetBytes(attributeValue)) Then
													valuesFound += 1
												End If
												k += 1
											End While
											If valuesFound = GetCount(attributeValues) Then
												attributesFound += 1
											End If
										End If
									End If
									j += 1
								End While
								' Every stored attribute must be found. For example, two stored
								' attributes that both match give 2 = 2 and select this bag, and
								' an empty attribute set gives 0 = 0 and matches too.
								If attributesFound = GetCount(entryAttributes) Then
									index = i
								End If
							End If
						Else
							index = i
						End If
					End If
				End If
				i += 1
			End While

			If index <> -1 Then
				RemoveListItem(_entries, index)
				_certificateBagsChanged = True
			End If
		End Sub

		''' <summary>
		''' Keys of different sizes are unequal without building their XML forms. Otherwise the XML
		''' forms written with False decide.
		''' </summary>
		Private Function KeysEqual(first As AsymmetricAlgorithm, second As AsymmetricAlgorithm) As Boolean
			If GetKeySize(first) <> GetKeySize(second) Then
				Return False
			End If
			Return StringsEqual(ToXml(first, False), ToXml(second, False))
		End Function

		Public Sub AddEncryptedKey(key As AsymmetricAlgorithm)
			AddEncryptedKey(key, Nothing)
		End Sub

		Public Sub AddEncryptedKey(key As AsymmetricAlgorithm, attributes As IDictionary)
			Dim found As Boolean = False
			Dim i As Integer = 0
			' Stops at the first stored key equal to the given one, so an equal key is never added
			' twice.
			While Not found AndAlso i < GetListCount(_entries)
				Dim bag As Bag = DirectCast(GetListItem(_entries, i), Bag)
				If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(30868)) Then
					Dim value As ASN1 = GetItem(GetElement(bag), 1)
					Dim document As New PKCS8.EncryptedPrivateKeyInfo(GetBytes(value))
					' The stored key is decrypted with the algorithm, salt and iteration count
					' recorded in its own encrypted document.
					Dim decrypted As Byte() = Decrypt(GetAlgorithm(document), GetSalt(document), GetIterationCount(document), GetEncryptedData(document))
					Dim reader As New PKCS8.PrivateKeyInfo(decrypted)
					Dim privateKey As Byte() = GetPrivateKey(reader)
					Dim candidate As AsymmetricAlgorithm = Nothing
					' The first byte is the DER tag of the private key: 2 (INTEGER) selects DSA
					' and 48 (0x30, SEQUENCE) selects RSA. Any other tag aborts the whole call.
					Select Case privateKey(0)
						Case 2
							Dim parameters As New DSAParameters()
							candidate = DecodeDsa(privateKey, parameters)
						Case 48
							candidate = DecodeRsa(privateKey)
						Case Else
							' Both buffers are cleared before throwing so the plaintext key does
							' not stay in memory on the error path.
							ClearBuffer(decrypted, 0, decrypted.Length)
							ClearBuffer(privateKey, 0, privateKey.Length)
							Throw New CryptographicException(Messages.StringDecoder.GetString(30924))
					End Select

					ClearBuffer(decrypted, 0, decrypted.Length)
					ClearBuffer(privateKey, 0, privateKey.Length)

					If KeysEqual(key, candidate) Then
						found = True
					End If
				End If
				i += 1
			End While

			If Not found Then
				' Appended at the end with the given attributes, which are Nothing when called
				' from the single-argument overload.
				AddListItem(_entries, New Bag(Messages.StringDecoder.GetString(30980), EncodeProtectedKey(key, attributes)))
				_keyBagsChanged = True
			End If
		End Sub

		''' <summary>
		''' Removes the first encrypted entry whose key equals the given one, and sets
		''' _keyBagsChanged only when one was removed.
		''' </summary>
		Public Sub RemoveEncryptedKey(key As AsymmetricAlgorithm)
			Dim index As Integer = -1
			Dim i As Integer = 0
			While index = -1 AndAlso i < GetListCount(_entries)
				Dim bag As Bag = DirectCast(GetListItem(_entries, i), Bag)
				If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31036)) Then
					Dim value As ASN1 = GetItem(GetElement(bag), 1)
					Dim document As New PKCS8.EncryptedPrivateKeyInfo(GetBytes(value))
					Dim decrypted As Byte() = Decrypt(GetAlgorithm(document), GetSalt(document), GetIterationCount(document), GetEncryptedData(document))
					Dim reader As New PKCS8.PrivateKeyInfo(decrypted)
					Dim privateKey As Byte() = GetPrivateKey(reader)
					Dim candidate As AsymmetricAlgorithm = Nothing
					' Uses the same tag dispatch as AddEncryptedKey, so an unknown tag throws and
					' leaves the list unchanged.
					Select Case privateKey(0)
						Case 2
							Dim parameters As New DSAParameters()
							candidate = DecodeDsa(privateKey, parameters)
						Case 48
							candidate = DecodeRsa(privateKey)
						Case Else
							ClearBuffer(decrypted, 0, decrypted.Length)
							ClearBuffer(privateKey, 0, privateKey.Length)
							Throw New CryptographicException(Messages.StringDecoder.GetString(31092))
					End Select

					ClearBuffer(decrypted, 0, decrypted.Length)
					ClearBuffer(privateKey, 0, privateKey.Length)

					If KeysEqual(key, candidate) Then
						index = i
					End If
				End If
				i += 1
			End While

			If index <> -1 Then
				RemoveListItem(_entries, index)
				_keyBagsChanged = True
			End If
		End Sub

		Public Sub AddKey(key As AsymmetricAlgorithm)
			AddKey(key, Nothing)
		End Sub

		Public Sub AddKey(key As AsymmetricAlgorithm, attributes As IDictionary)
			Dim found As Boolean = False
			Dim i As Integer = 0
			While Not found AndAlso i < GetListCount(_entries)
				Dim bag As Bag = DirectCast(GetListItem(_entries, i), Bag)
				If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31148)) Then
					Dim value As ASN1 = GetItem(GetElement(bag), 1)
					' Unlike the encrypted kind, these bags hold the private key info directly, so
					' no decryption is needed.
					Dim reader As New PKCS8.PrivateKeyInfo(GetBytes(value))
					Dim privateKey As Byte() = GetPrivateKey(reader)
					Dim candidate As AsymmetricAlgorithm = Nothing
					Select Case privateKey(0)
						Case 2
							Dim parameters As New DSAParameters()
							candidate = DecodeDsa(privateKey, parameters)
						Case 48
							candidate = DecodeRsa(privateKey)
						Case Else
							ClearBuffer(privateKey, 0, privateKey.Length)
							Throw New CryptographicException(Messages.StringDecoder.GetString(31204))
					End Select

					ClearBuffer(privateKey, 0, privateKey.Length)

					If KeysEqual(key, candidate) Then
						found = True
					End If
				End If
				i += 1
			End While

			If Not found Then
				' Only this path sets the flag, so a key already present leaves both the list and
				' the flag as they were.
				AddListItem(_entries, New Bag(Messages.StringDecoder.GetString(31260), EncodePrivateKey(key, attributes)))
				_keyBagsChanged = True
			End If
		End Sub

	End Class

End Namespace
