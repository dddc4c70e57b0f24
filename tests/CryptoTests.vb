Imports System.IO
Imports App.Cryptography
Imports Asn1Encoding
Imports KeyProtection
Imports Mono.Security
Imports Xunit

Public Class CryptoTests

    ''' <summary>
    ''' BitConverter.ToString writes each byte as two upper-case hex digits joined by hyphens, so
    ''' the expected encodings below read as "30-81-CE-...".
    ''' </summary>
    Private Shared Function Hex(ByVal data As Byte()) As String
        Return BitConverter.ToString(data)
    End Function

    ' DER

    <Fact>
    Public Sub Asn1_ParsesAndEncodesNestedLongForm()
        ' 200 content bytes exceed the 127 that a short-form DER length can hold, so the inner
        ' OCTET STRING (tag 4) needs the long-form length 81-C8.
        Dim long200 As Byte() = Enumerable.Repeat(CByte(7), 200).ToArray()
        Dim inner As New ASN1(CByte(4), long200)
        Dim root As New ASN1(CByte(48))
        root.Add(New ASN1(CByte(2), New Byte() {5}))
        root.Add(inner)
        Dim encoded As Byte() = root.GetBytes()
        ' The outer SEQUENCE (tag 48 = 0x30) holds 02-01-05 (3 bytes) plus 04-81-C8 with 200 bytes
        ' (203), so its length is 206 = 0xCE, also in long form as 81-CE.
        Assert.Equal("30-81-CE-02-01-05-04-81-C8", Hex(encoded.Take(9).ToArray()))

        Dim parsed As New ASN1(encoded)
        Assert.Equal(CByte(48), parsed.Tag)
        Assert.Equal(2, parsed.Count)
        Assert.Equal(5, ASN1Convert.ToInt32(parsed(0)))
        Assert.Equal(long200, parsed(1).Value)
        ' Re-encoding the parsed tree must give back the identical bytes, which shows that
        ' long-form lengths survive a parse.
        Assert.Equal(encoded, parsed.GetBytes())
    End Sub

    ' Asn1Schema

    <Fact>
    Public Sub EncodeBytes_PicksPrintableStringForPlainText()
        Dim name As New Asn1Schema.UnboundedStringType("2.5.4.3")
        name.Value = "ab"
        Assert.Equal("30-09-06-03-55-04-03-13-02-61-62", Hex(name.EncodeBytes()))
    End Sub

    <Fact>
    Public Sub EncodeBytes_CharacterOutsidePrintableStringForcesBmpString()
        Dim name As New Asn1Schema.StringTypeVariant1("2.5.4.3", 64)
        name.Value = "a@"
        ' '@' and '&' are outside the PrintableString character set, so the value falls back to
        ' BMPString (tag 0x1E), two big-endian bytes per character: "a@" becomes 00-61-00-40.
        Assert.Equal("30-0B-06-03-55-04-03-1E-04-00-61-00-40", Hex(name.EncodeBytes()))
        name.Value = "a&"
        Assert.Equal("30-0B-06-03-55-04-03-1E-04-00-61-00-26", Hex(name.EncodeBytes()))
    End Sub

    <Fact>
    Public Sub EncodeBytes_GivenTagOverridesChoice()
        Dim name As New Asn1Schema.StringTypeVariant12("1.2.840.113549.1.9.1", 64)
        name.Value = "a@b"
        ' Skipping 13 bytes passes the 2-byte SEQUENCE header and the 11-byte OID element (06-09
        ' plus nine content bytes); the value that remains carries the requested tag 22 (0x16) for
        ' "a@b".
        Assert.Equal("16-03-61-40-62", Hex(name.EncodeBytes(22).Skip(13).ToArray()))
    End Sub

    <Fact>
    Public Sub Value_LongerThanLimitThrows()
        Dim name As New Asn1Schema.StringTypeVariant5("2.5.4.6", 2)
        name.Value = "ab"
        ' With a limit of 2, a three-character value is rejected with FormatException, and the
        ' previous "ab" is kept, so the check runs before the value is stored.
        Assert.Throws(Of FormatException)(Sub() name.Value = "abc")
        Assert.Equal("ab", name.Value)
    End Sub

    ' ProtectedKey

    <Fact>
    Public Sub LoadKey_ThirtyTwoCharsKeepsLowByte()
        Dim key As New ProtectedKey()
        ' U+0141 has low byte 0x41 = 65, so a 32-character key is expected to become one byte per
        ' character, taken from each character's low byte; 'b' gives 98.
        key.LoadKey(ChrW(&H141) & New String("b"c, 31))
        Assert.Equal(CByte(65), key.GetKeyBytes()(0))
        Assert.Equal(CByte(98), key.GetKeyBytes()(31))
    End Sub

    <Fact>
    Public Sub LoadKey_NinetySixDigitsAreDecimalBytes()
        Dim key As New ProtectedKey()
        ' "007255" plus thirty "000" is 96 digits, read as 32 three-digit decimal bytes: 007 gives
        ' 7, 255 gives 255 and 000 gives 0.
        key.LoadKey("007255" & String.Concat(Enumerable.Repeat("000", 30)))
        Assert.Equal(New Byte() {7, 255, 0}, key.GetKeyBytes().Take(3).ToArray())
        Assert.True(key.GetHexEncoded())
    End Sub

    <Fact>
    Public Sub LoadKey_BadDigitsOrMissingSeparatorThrow()
        Dim key As New ProtectedKey()
        ' A first group of 256 does not fit in a byte, so loading throws OverflowException.
        Assert.Throws(Of OverflowException)(Sub() key.LoadKey("256" & String.Concat(Enumerable.Repeat("000", 31))))
        ' A four-character string that is neither 32 characters nor 96 digits is expected to fail
        ' with IndexOutOfRangeException.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() key.LoadKey("QUJD"))
        ' IsValidKey reports the same overflowing string as invalid instead of throwing.
        Assert.False(ProtectedKey.IsValidKey("256" & String.Concat(Enumerable.Repeat("000", 31))))
    End Sub

    <Fact>
    Public Sub NewAndEmptyKeysAre2048Bit()
        Dim key As New ProtectedKey()
        Assert.Equal(2048, key.GetRsa().KeySize)
        ' An empty string is expected not to throw, and it leaves a 2048-bit RSA key in place.
        key.LoadKey("")
        Assert.Equal(2048, key.GetRsa().KeySize)
    End Sub

    <Fact>
    Public Sub LoadKeyFile_ThirtyTwoByteFileIsRawKey()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            Dim raw As Byte() = Enumerable.Range(1, 32).Select(Function(i) CByte(i)).ToArray()
            File.WriteAllBytes(path, raw)
            Dim key As New ProtectedKey()
            ' The RSA XML is captured before loading, so the test can show that reading a 32-byte
            ' raw key file leaves the RSA key untouched.
            Dim xml As String = key.GetRsaXml()
            key.LoadKeyFile(path)
            Assert.Equal(raw, key.GetKeyBytes())
            Assert.True(key.GetHexEncoded())
            Assert.Equal(xml, key.GetRsaXml())
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub New_NothingKeyThrows()
        ' The declaration is wrapped in a Sub lambda because Assert.Throws needs code to run, and
        ' a Nothing key fails at construction.
        Assert.Throws(Of ArgumentNullException)(Sub()
                                                     Dim key As New ProtectedKey(Nothing)
                                                 End Sub)
    End Sub

    ' OrderedDictionary

    <Fact>
    Public Sub OrderedDictionary_RemoveIgnoresAMissingKey()
        Dim entries As New App.Collections.OrderedDictionary()
        entries.Add("a", 1)
        ' Removing an absent key does nothing; the count reaching 0 after "a" is removed shows
        ' that "b" changed nothing.
        entries.Remove("b")
        entries.Remove("a")
        Assert.Equal(0, entries.Count)
    End Sub

    ' KeyBlobCodec

    ' A PFX without MAC whose one plain content holds one bag of type 1.2.3.
    Private Shared Function OneBagPfx() As Byte()
        ' The bag is SEQUENCE { OID 1.2.3, [0] (tag 160 = 0xA0) { OCTET STRING 01-02 } },
        ' following the PKCS#12 SafeBag layout.
        Dim bag As New ASN1(CByte(48))
        bag.Add(ASN1Convert.FromOid("1.2.3"))
        bag.Add(New ASN1(CByte(160))).Add(New ASN1(CByte(4), New Byte() {1, 2}))
        Dim bags As New ASN1(CByte(48))
        bags.Add(bag)
        Dim safe As New PKCS7.ContentInfo()
        safe.ContentType = PKCS7.Oid.data
        ' At each level the encoded inner SEQUENCE is wrapped in an OCTET STRING inside a data
        ' ContentInfo: first the bag list, then the list of safes as the authenticated safe.
        safe.Content.Add(New ASN1(CByte(4), bags.GetBytes()))
        Dim safes As New ASN1(CByte(48))
        safes.Add(KeyBlobCodec.GetAsn(safe))
        Dim authSafe As New PKCS7.ContentInfo()
        authSafe.ContentType = PKCS7.Oid.data
        authSafe.Content.Add(New ASN1(CByte(4), safes.GetBytes()))
        Dim pfx As New ASN1(CByte(48))
        ' Version 3 is the PFX version; no MacData element follows the authenticated safe.
        pfx.Add(New ASN1(CByte(2), New Byte() {3}))
        pfx.Add(KeyBlobCodec.GetAsn(authSafe))
        Return pfx.GetBytes()
    End Function

    <Fact>
    Public Sub PasswordLimit_BelowThirtyTwoThrows()
        Try
            ' The limit is shared static state; 32 is accepted, and a rejected 31 leaves the limit
            ' at 32.
            KeyBlobCodec.SetPasswordLimit(32)
            Assert.Equal(32, KeyBlobCodec.GetPasswordLimit())
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() KeyBlobCodec.SetPasswordLimit(31))
            Assert.Equal(32, KeyBlobCodec.GetPasswordLimit())
        Finally
            ' Resetting in Finally keeps the 32 limit from leaking into other tests that read the
            ' same static setting.
            KeyBlobCodec.SetPasswordLimit(Integer.MaxValue)
        End Try
    End Sub

    <Fact>
    Public Sub Store_ReadsBagsAndWritesThemBack()
        Dim data As Byte() = OneBagPfx()
        Dim store As New KeyBlobCodec(data)
        ' Parsing and re-serialising must reproduce the input byte for byte, and a clone must
        ' serialise the same way and keep the same iteration count.
        Assert.Equal(data, store.ToBytes())
        Dim copy As KeyBlobCodec = DirectCast(store.Clone(), KeyBlobCodec)
        Assert.Equal(data, copy.ToBytes())
        Assert.Equal(store.GetIterations(), copy.GetIterations())
    End Sub

    <Fact>
    Public Sub SaveToFile_LoadFromFileKeepsBags()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            Dim data As Byte() = OneBagPfx()
            Call New KeyBlobCodec(data).SaveToFile(path)
            Assert.Equal(data, KeyBlobCodec.LoadFromFile(path).ToBytes())
            ' The Function lambda form is used because LoadFromFile returns a value; a Nothing
            ' path is expected to throw ArgumentNullException.
            Assert.Throws(Of ArgumentNullException)(Function() KeyBlobCodec.LoadFromFile(Nothing))
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
