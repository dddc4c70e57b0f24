' Builds the ASN.1 pieces of a PKCS#12 container and its integrity check. EncodePrivateKey wraps
' an RSA or DSA key in a PKCS#8 PrivateKeyInfo, and EncodeCertificate wraps an entry's raw
' certificate bytes in a PKCS#7 ContentInfo. Each result is a SEQUENCE bag holding an OID, a [0]
' value and, when present, a SET of attributes. Both bag builders read the same attribute
' dictionary shape: string keys mapping to ArrayLists of byte arrays. ComputeMac is independent:
' it derives an HMAC-SHA1 key from a password, salt and iteration count and signs already encoded
' bytes.
Imports Mono.Security
Imports Mono.Security.Cryptography
Imports Mono.Security.X509
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography

Namespace App.Cryptography
    Friend Partial Class KeyBlobCodec
        Implements ICloneable

        Public Const MinimumPasswordLimit As Integer = 32

        ''' <summary>
        ''' Returns a new bag tree on every call and keeps no state between calls, so one key can be
        ''' encoded repeatedly with different attribute dictionaries.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Function EncodePrivateKey(ByVal key As AsymmetricAlgorithm, ByVal attributes As IDictionary) As ASN1
            Dim keyInfo As New PKCS8.PrivateKeyInfo()
            ' RSA is tested before DSA and any other algorithm throws. A Nothing key fails both
            ' TypeOf tests and then raises NullReferenceException from key.ToString() rather than
            ' the CryptographicException.
            If TypeOf key Is RSA Then
                SetAlgorithm(keyInfo, Literals.LiteralTable.GetString(29106))
                SetPrivateKey(keyInfo, EncodeRsaKey(DirectCast(key, RSA)))
            ElseIf TypeOf key Is DSA Then
                SetAlgorithm(keyInfo, Nothing)
                SetPrivateKey(keyInfo, EncodeDsaKey(DirectCast(key, DSA)))
            Else
                Throw New CryptographicException(Literals.LiteralTable.GetString(29196), key.ToString())
            End If

            ' 48 is the universal SEQUENCE tag (0x30) and 160 is the constructed context tag [0]
            ' (0xA0). The bag is therefore SEQUENCE { OID, [0] { PrivateKeyInfo bytes }, optional
            ' SET }.
            Dim safeBag As New ASN1(CByte(48))
            AddElement(safeBag, CreateOid(Literals.LiteralTable.GetString(29356)))
            Dim bagValue As New ASN1(CByte(160))
            AddElement(bagValue, New ASN1(GetBytes(keyInfo)))
            AddElement(safeBag, bagValue)

            ' A Nothing dictionary leaves the bag with exactly two elements, the OID and the [0]
            ' value.
            If attributes IsNot Nothing Then
                ' 49 is the SET tag (0x31); every recognised attribute becomes one SEQUENCE of OID
                ' plus value SET inside it.
                Dim bagAttributes As New ASN1(CByte(49))
                Dim entries As IDictionaryEnumerator = GetDictionaryEnumerator(attributes)
                While MoveNext(entries)
                    Dim attributeName As String = DirectCast(GetEntryKey(entries), String)
                    ' Only two literal key names are acted on and all other keys are skipped
                    ' silently. A key that is not a String, or a value that is not an ArrayList,
                    ' throws InvalidCastException.
                    Select Case attributeName
                        Case Literals.LiteralTable.GetString(29150)
                            Dim names As ArrayList = DirectCast(GetEntryValue(entries), ArrayList)
                            ' An empty list adds nothing for that name, so no attribute with an
                            ' empty value SET is written.
                            If GetListCount(names) > 0 Then
                                Dim nameAttribute As New ASN1(CByte(48))
                                AddElement(nameAttribute, CreateOid(Literals.LiteralTable.GetString(29060)))
                                Dim nameValues As New ASN1(CByte(49))
                                Dim values As IEnumerator = GetListEnumerator(names)
                                Try
                                    While MoveNext(values)
                                        Dim value As Byte() = DirectCast(GetCurrent(values), Byte())
                                        ' Tag 30 is BMPString (0x1E). The bytes are stored as
                                        ' given with no conversion, so the caller must supply them
                                        ' already encoded.
                                        Dim nameValue As New ASN1(CByte(30))
                                        SetValue(nameValue, value)
                                        AddElement(nameValues, nameValue)
                                    End While
                                Finally
                                    ' Works like the cleanup of a For Each loop: the enumerator is
                                    ' disposed when it implements IDisposable. This also runs when
                                    ' an element that is not a Byte() makes the cast above throw.
                                    Dim disposable As IDisposable = TryCast(values, IDisposable)
                                    If disposable IsNot Nothing Then
                                        DisposeObject(disposable)
                                    End If
                                End Try
                                AddElement(nameAttribute, nameValues)
                                AddElement(bagAttributes, nameAttribute)
                            End If
                        Case Literals.LiteralTable.GetString(29310)
                            Dim keyIds As ArrayList = DirectCast(GetEntryValue(entries), ArrayList)
                            If GetListCount(keyIds) > 0 Then
                                Dim keyIdAttribute As New ASN1(CByte(48))
                                AddElement(keyIdAttribute, CreateOid(Literals.LiteralTable.GetString(29264)))
                                Dim keyIdValues As New ASN1(CByte(49))
                                Dim values As IEnumerator = GetListEnumerator(keyIds)
                                Try
                                    While MoveNext(values)
                                        Dim value As Byte() = DirectCast(GetCurrent(values), Byte())
                                        ' Tag 4 is OCTET STRING, so each key identifier goes in as
                                        ' raw bytes.
                                        Dim keyIdValue As New ASN1(CByte(4))
                                        SetValue(keyIdValue, value)
                                        AddElement(keyIdValues, keyIdValue)
                                    End While
                                Finally
                                    Dim disposable As IDisposable = TryCast(values, IDisposable)
                                    If disposable IsNot Nothing Then
                                        DisposeObject(disposable)
                                    End If
                                End Try
                                AddElement(keyIdAttribute, keyIdValues)
                                AddElement(bagAttributes, keyIdAttribute)
                            End If
                    End Select
                End While

                ' The SET is appended only when it holds at least one attribute. For example, a
                ' dictionary whose only matching entries are empty lists still gives a two-element
                ' bag.
                If GetCount(bagAttributes) > 0 Then
                    AddElement(safeBag, bagAttributes)
                End If
            End If

            Return safeBag
        End Function

        ''' <summary>
        ''' Builds SEQUENCE { OID, [0] { ContentInfo }, optional SET }, with the same shape as the
        ''' private key bag but different type and attribute literals.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Function EncodeCertificate(ByVal entry As Entry, ByVal attributes As IDictionary) As ASN1
            ' The entry's raw bytes become an OCTET STRING (tag 4), which is added to the
            ' ContentInfo's items after its content type is set.
            Dim rawData As New ASN1(CByte(4), GetRawData(entry))
            Dim content As New PKCS7.ContentInfo()
            SetContentType(content, Literals.LiteralTable.GetString(29734))
            AddElement(GetRawItems(content), rawData)
            Dim bagValue As New ASN1(CByte(160))
            ' The [0] wrapper holds the ASN.1 form of the whole ContentInfo, type included, not
            ' just the octet string.
            AddElement(bagValue, GetAsn(content))

            Dim safeBag As New ASN1(CByte(48))
            AddElement(safeBag, CreateOid(Literals.LiteralTable.GetString(29830)))
            AddElement(safeBag, bagValue)

            ' The attribute handling repeats EncodePrivateKey step for step but matches other
            ' literal names and OIDs. A change to one copy usually needs the same change in the
            ' other.
            If attributes IsNot Nothing Then
                Dim bagAttributes As New ASN1(CByte(49))
                Dim entries As IDictionaryEnumerator = GetDictionaryEnumerator(attributes)
                While MoveNext(entries)
                    Dim attributeName As String = DirectCast(GetEntryKey(entries), String)
                    Select Case attributeName
                        Case Literals.LiteralTable.GetString(29642)
                            Dim names As ArrayList = DirectCast(GetEntryValue(entries), ArrayList)
                            If GetListCount(names) > 0 Then
                                Dim nameAttribute As New ASN1(CByte(48))
                                AddElement(nameAttribute, CreateOid(Literals.LiteralTable.GetString(29784)))
                                Dim nameValues As New ASN1(CByte(49))
                                Dim values As IEnumerator = GetListEnumerator(names)
                                Try
                                    While MoveNext(values)
                                        Dim value As Byte() = DirectCast(GetCurrent(values), Byte())
                                        Dim nameValue As New ASN1(CByte(30))
                                        SetValue(nameValue, value)
                                        AddElement(nameValues, nameValue)
                                    End While
                                Finally
                                    Dim disposable As IDisposable = TryCast(values, IDisposable)
                                    If disposable IsNot Nothing Then
                                        DisposeObject(disposable)
                                    End If
                                End Try
                                AddElement(nameAttribute, nameValues)
                                AddElement(bagAttributes, nameAttribute)
                            End If
                        Case Literals.LiteralTable.GetString(29688)
                            Dim keyIds As ArrayList = DirectCast(GetEntryValue(entries), ArrayList)
                            If GetListCount(keyIds) > 0 Then
                                Dim keyIdAttribute As New ASN1(CByte(48))
                                AddElement(keyIdAttribute, CreateOid(Literals.LiteralTable.GetString(29504)))
                                Dim keyIdValues As New ASN1(CByte(49))
                                Dim values As IEnumerator = GetListEnumerator(keyIds)
                                Try
                                    While MoveNext(values)
                                        Dim value As Byte() = DirectCast(GetCurrent(values), Byte())
                                        Dim keyIdValue As New ASN1(CByte(4))
                                        SetValue(keyIdValue, value)
                                        AddElement(keyIdValues, keyIdValue)
                                    End While
                                Finally
                                    Dim disposable As IDisposable = TryCast(values, IDisposable)
                                    If disposable IsNot Nothing Then
                                        DisposeObject(disposable)
                                    End If
                                End Try
                                AddElement(keyIdAttribute, keyIdValues)
                                AddElement(bagAttributes, keyIdAttribute)
                            End If
                    End Select
                End While

                If GetCount(bagAttributes) > 0 Then
                    AddElement(safeBag, bagAttributes)
                End If
            End If

            Return safeBag
        End Function

        ''' <summary>
        ''' The PKCS#12 derivation object must have its hash name, password, salt and iteration
        ''' count all set before the key is derived. Otherwise the MAC would not repeat on
        ''' verification with the same inputs.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Function ComputeMac(ByVal password As Byte(), ByVal salt As Byte(), ByVal iterations As Integer, ByVal data As Byte()) As Byte()
            Dim setup As New PKCS12.DeriveBytes()
            SetHashName(setup, Messages.StringDecoder.GetString(30158))
            SetPassword(setup, password)
            SetSalt(setup, salt)
            SetIterationCount(setup, iterations)
            Dim hmac As HMACSHA1 = CreateHmac()
            ' 20 bytes is the SHA-1 output length, so the derived key is as long as an HMAC-SHA1
            ' digest.
            SetKey(hmac, DeriveMacKey(setup, 20))
            ' Hashes all of data from offset 0, and the result is 20 bytes. A Nothing data array
            ' throws at data.Length before any hashing.
            Return ComputeHash(hmac, data, 0, data.Length)
        End Function
    End Class
End Namespace
