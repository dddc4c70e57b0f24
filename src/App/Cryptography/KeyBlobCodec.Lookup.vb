Imports Mono.Security
Imports Mono.Security.Cryptography
Imports System.Security.Cryptography

Namespace App.Cryptography
    Partial Friend Class KeyBlobCodec

        Public Sub RemoveKey(key As AsymmetricAlgorithm)
            ' foundIndex stays -1 until a match, so the loop stops at the first match. Removal
            ' waits until after the loop, so the list is not changed while it is being indexed.
            Dim foundIndex As Integer = -1
            Dim i As Integer = 0
            Do While foundIndex = -1 AndAlso i < GetListCount(_entries)
                Dim bag As Bag = CType(GetListItem(_entries, i), Bag)
                ' Only bags whose id equals this decoded string are decoded; the others are
                ' skipped without parsing.
                If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31316)) Then
                    Dim bagValue As ASN1 = GetItem(GetElement(bag), 1)
                    Dim reader As New PKCS8.PrivateKeyInfo(GetBytes(bagValue))
                    Dim keyData As Byte() = GetPrivateKey(reader)
                    Dim candidate As AsymmetricAlgorithm = Nothing
                    ' The first byte picks the decoder: 2, the DER INTEGER tag, goes to DecodeDsa,
                    ' and &H30, the DER SEQUENCE tag, goes to DecodeRsa.
                    Select Case keyData(0)
                        Case 2
                            Dim dsaParams As New DSAParameters()
                            candidate = DecodeDsa(keyData, dsaParams)
                        Case &H30
                            candidate = DecodeRsa(keyData)
                        Case Else
                            ' The buffer is zeroed before throwing so the key bytes are not left
                            ' in memory. The exception ends the whole search, so an unreadable bag
                            ' earlier in the list also stops removal of a later match.
                            ClearBuffer(keyData, 0, keyData.Length)
                            Throw New CryptographicException(Messages.StringDecoder.GetString(31372))
                    End Select
                    ' Raw key bytes are wiped once decoding is done, whether or not the key
                    ' matches.
                    ClearBuffer(keyData, 0, keyData.Length)
                    If KeysEqual(key, candidate) Then
                        foundIndex = i
                    End If
                End If
                i += 1
            Loop
            If foundIndex <> -1 Then
                ' Only the first matching bag is removed. With no match, the list and
                ' _keyBagsChanged are left as they were.
                RemoveListItem(_entries, foundIndex)
                _keyBagsChanged = True
            End If
        End Sub

        Public Function ReadAsymmetricKey(attributes As IDictionary) As AsymmetricAlgorithm
            For Each bag As Bag In _entries
                ' Bags with either of two ids are considered; all other bags are skipped.
                If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31428)) OrElse StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31484)) Then
                    Dim element As ASN1 = GetElement(bag)
                    ' Only bags with exactly three elements are matched: item 1 holds the bag
                    ' value and item 2 the attribute set.
                    If GetCount(element) = 3 Then
                        Dim bagAttributes As ASN1 = GetItem(element, 2)
                        Dim matchCount As Integer = 0
                        For i As Integer = 0 To GetCount(bagAttributes) - 1
                            Dim attribute As ASN1 = GetItem(bagAttributes, i)
                            Dim attributeName As ASN1 = GetItem(attribute, 0)
                            Dim name As String = ResolveString(attributeName)
                            ' A name absent from the caller's dictionary adds no match, so the bag
                            ' then fails the final count check.
                            Dim expected As ArrayList = CType(LookupValue(attributes, name), ArrayList)
                            If expected IsNot Nothing Then
                                Dim values As ASN1 = GetItem(attribute, 1)
                                ' The value lists must have equal length and equal bytes at each
                                ' position, so their order matters.
                                If GetListCount(expected) = GetCount(values) Then
                                    Dim valueMatches As Integer = 0
                                    For j As Integer = 0 To GetCount(values) - 1
                                        Dim value As ASN1 = GetItem(values, j)
                                        Dim data As Byte() = CType(GetListItem(expected, j), Byte())
                                        If BytesEqual(data, GetBytes(value)) Then
                                            valueMatches += 1
                                        End If
                                    Next
                                    If valueMatches = GetCount(values) Then
                                        matchCount += 1
                                    End If
                                End If
                            End If
                        Next
                        ' Every bag attribute must have matched, and dictionary keys not present
                        ' in the bag are ignored. For example, a bag with two attributes of which
                        ' only one matches gives 1 against 2 and is skipped. A bag with an empty
                        ' attribute set gives 0 against 0 and matches any dictionary.
                        If matchCount = GetCount(bagAttributes) Then
                            Dim bagValue As ASN1 = GetItem(element, 1)
                            Dim result As AsymmetricAlgorithm = Nothing
                            ' The bag id is checked against two further strings. If it equals
                            ' neither, result stays Nothing and is still returned, which ends the
                            ' search at this bag.
                            If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31540)) Then
                                Dim reader As New PKCS8.PrivateKeyInfo(GetBytes(bagValue))
                                Dim keyData As Byte() = GetPrivateKey(reader)
                                ' Unlike RemoveKey, an unrecognised lead byte here does not
                                ' throw and leaves result as Nothing.
                                Select Case keyData(0)
                                    Case 2
                                        Dim dsaParams As New DSAParameters()
                                        result = DecodeDsa(keyData, dsaParams)
                                    Case &H30
                                        result = DecodeRsa(keyData)
                                End Select
                                ClearBuffer(keyData, 0, keyData.Length)
                            ElseIf StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31596)) Then
                                Dim document As New PKCS8.EncryptedPrivateKeyInfo(GetBytes(bagValue))
                                ' The algorithm, salt and iteration count come from the encrypted
                                ' document itself, and Decrypt turns its data into plain
                                ' PrivateKeyInfo bytes.
                                Dim decrypted As Byte() = Decrypt(GetAlgorithm(document), GetSalt(document), GetIterationCount(document), GetEncryptedData(document))
                                Dim reader As New PKCS8.PrivateKeyInfo(decrypted)
                                Dim keyData As Byte() = GetPrivateKey(reader)
                                Select Case keyData(0)
                                    Case 2
                                        Dim dsaParams As New DSAParameters()
                                        result = DecodeDsa(keyData, dsaParams)
                                    Case &H30
                                        result = DecodeRsa(keyData)
                                End Select
                                ClearBuffer(keyData, 0, keyData.Length)
                                ' Both the extracted key bytes and the whole decrypted buffer are
                                ' zeroed.
                                ClearBuffer(decrypted, 0, decrypted.Length)
                            End If
                            Return result
                        End If
                    End If
                End If
            Next
            ' Reached only when no bag passes the id, element-count and attribute checks.
            Return Nothing
        End Function

        Public Function ReadCertificate(attributes As IDictionary) As Entry
            For Each bag As Bag In _entries
                ' Bags are matched on attributes exactly as in ReadAsymmetricKey, but only bags
                ' with this single id are considered.
                If StringsEqual(GetBagId(bag), Messages.StringDecoder.GetString(31652)) Then
                    Dim element As ASN1 = GetElement(bag)
                    If GetCount(element) = 3 Then
                        Dim bagAttributes As ASN1 = GetItem(element, 2)
                        Dim matchCount As Integer = 0
                        For i As Integer = 0 To GetCount(bagAttributes) - 1
                            Dim attribute As ASN1 = GetItem(bagAttributes, i)
                            Dim attributeName As ASN1 = GetItem(attribute, 0)
                            Dim name As String = ResolveString(attributeName)
                            Dim expected As ArrayList = CType(LookupValue(attributes, name), ArrayList)
                            If expected IsNot Nothing Then
                                Dim values As ASN1 = GetItem(attribute, 1)
                                If GetListCount(expected) = GetCount(values) Then
                                    Dim valueMatches As Integer = 0
                                    For j As Integer = 0 To GetCount(values) - 1
                                        Dim value As ASN1 = GetItem(values, j)
                                        Dim data As Byte() = CType(GetListItem(expected, j), Byte())
                                        If BytesEqual(data, GetBytes(value)) Then
                                            valueMatches += 1
                                        End If
                                    Next
                                    If valueMatches = GetCount(values) Then
                                        matchCount += 1
                                    End If
                                End If
                            End If
                        Next
                        If matchCount = GetCount(bagAttributes) Then
                            Dim bagValue As ASN1 = GetItem(element, 1)
                            ' The bag value is parsed as a PKCS7 ContentInfo, and the bytes of its
                            ' first raw item become the returned Entry. The first matching bag in
                            ' list order wins.
                            Dim writer As New PKCS7.ContentInfo(GetBytes(bagValue))
                            Return New Entry(GetBytes(GetItem(GetRawItems(writer), 0)))
                        End If
                    End If
                End If
            Next
            ' Nothing is returned when no certificate bag matches.
            Return Nothing
        End Function

    End Class
End Namespace
