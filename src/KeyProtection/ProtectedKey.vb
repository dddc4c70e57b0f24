' Holds a key block with an RSA key pair and moves them between memory, text and files. A new
' instance starts with a fresh 32-byte random block and a 2048-bit pair, or wraps a supplied RSA
' key. LoadKey and LoadKeyFile then replace that state from a string or a file, splitting on "|"
' and rebuilding the RSA object through RsaFromXml. SaveKeyFile, ToString and ToEncodedString
' write the base64 block, a separator and the RSA XML. The shared SignData and VerifyData hash
' data and apply PKCS#1 signatures with any RSA key they are given.
Imports System.IO
Imports System.Security.Cryptography
Imports Messages

Namespace KeyProtection
    Partial Friend NotInheritable Class ProtectedKey
        ''' <summary>
        ''' GetRsa creates this lazily while it is Nothing. SetRsa replaces it without touching
        ''' m_RsaXml.
        ''' </summary>
        Private m_Rsa As RSA
        ''' <summary>
        ''' Starts as a zero-length array (upper bound -1), so GetKeyBytes does not return Nothing
        ''' unless SetKeyBytes stored Nothing.
        ''' </summary>
        Private m_KeyBytes As Byte() = New Byte(-1) {}
        ''' <summary>
        ''' Stays empty until a key is generated or loaded, so an instance built from an existing
        ''' RSA key saves and prints an empty XML part.
        ''' </summary>
        Private m_RsaXml As String = ""
        ''' <summary>
        ''' Set True for a 32-byte raw key file and for 96-digit text. The 32-character LoadKey
        ''' branch leaves it unchanged, and the other load paths reset it to False.
        ''' </summary>
        Private m_HexEncoded As Boolean = False

        'Constructor that creates a new key
        Public Sub New()
            ' Runs before any key material is made, so it happens even if RSA generation below
            ' throws.
            RegisterInstance(Me)
            Dim rng As New RNGCryptoServiceProvider()
            m_KeyBytes = New Byte(31) {}
            ' Fills all 32 bytes (256 bits) from the cryptographic random generator.
            rng.GetBytes(m_KeyBytes)
            ' This creates a fresh 2048-bit pair. If exporting it fails, m_RsaXml keeps its
            ' earlier value, which is empty for a new instance.
            SetRsa(New RSACryptoServiceProvider(2048))
            Try
                m_RsaXml = GetRsa().ToXmlString(True)
            Catch 'ignore all exceptions
            End Try
            m_HexEncoded = False
        End Sub

        'Constructor that takes an existing RSA key
        Public Sub New(ByVal rsaKey As RSA)
            RegisterInstance(Me)
            ' The instance is already registered by the time a Nothing key throws.
            If rsaKey IsNot Nothing Then
                SetRsa(rsaKey)
                m_HexEncoded = False
            Else
                Throw New ArgumentNullException(StringDecoder.GetString(1702))
            End If
        End Sub

        'Load a keyfile
        Friend Sub LoadKeyFile(ByVal fileName As String)
            ' Only a file of exactly 32 bytes is taken as a raw key block. Any other length is
            ' reread below as text.
            Dim stream As Stream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim reader As New BinaryReader(stream)
            Dim isRawKey As Boolean = False
            If reader.BaseStream.Length = 32L Then
                SetKeyBytes(New Byte(CInt(reader.BaseStream.Length) - 1) {})
                SetKeyBytes(reader.ReadBytes(CInt(reader.BaseStream.Length)))
                isRawKey = True
                m_HexEncoded = True
            End If
            reader.Close()
            stream.Close()
            ' Both streams are closed before the text reader reopens the same file.
            If isRawKey Then
                Return
            End If
            m_HexEncoded = False
            Using textReader As New StreamReader(fileName)
                ' Only the first line is used. An empty file makes line Nothing and Split throws.
                ' A line without "|" makes parts(1) throw after m_KeyBytes has already been
                ' replaced.
                Dim line As String = textReader.ReadLine()
                Dim parts As String() = line.Split(New Char() {"|"c})
                m_KeyBytes = Convert.FromBase64String(parts(0))
                m_RsaXml = parts(1)
                SetRsa(New RSACryptoServiceProvider(1024))
                ' Rebuilding the RSA object from the stored XML keeps m_Rsa and m_RsaXml in
                ' agreement after a text load.
                SetRsa(RsaFromXml(m_RsaXml))
            End Using
        End Sub

        'Create an RSA key that matches an XML string
        Public Shared Function RsaFromXml(ByVal xml As String) As RSA
            Dim rsaProvider As RSA = New RSACryptoServiceProvider(1024)
            Dim rsaParams As New RSAParameters()
            ' Each parameter is the base64 text between markers. Start is IndexOf plus the marker
            ' length, and length is LastIndexOf minus IndexOf minus the marker length. With a
            ' marker of length 9 at index 10 and the closing marker at 50, that gives start 19 and
            ' length 31, which is indices 19 to 49. Exceptions propagate to the caller.
            rsaParams.Modulus = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1048)) + StringDecoder.GetString(1070).Length, xml.LastIndexOf(StringDecoder.GetString(1092)) - xml.IndexOf(StringDecoder.GetString(1116)) - StringDecoder.GetString(1138).Length))
            rsaParams.Exponent = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1160)) + StringDecoder.GetString(1184).Length, xml.LastIndexOf(StringDecoder.GetString(1208)) - xml.IndexOf(StringDecoder.GetString(1234)) - StringDecoder.GetString(1258).Length))
            rsaParams.P = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1282)) + StringDecoder.GetString(1292).Length, xml.LastIndexOf(StringDecoder.GetString(1302)) - xml.IndexOf(StringDecoder.GetString(1314)) - StringDecoder.GetString(1324).Length))
            rsaParams.Q = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1334)) + StringDecoder.GetString(1344).Length, xml.LastIndexOf(StringDecoder.GetString(1354)) - xml.IndexOf(StringDecoder.GetString(1366)) - StringDecoder.GetString(1376).Length))
            rsaParams.DP = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1386)) + StringDecoder.GetString(1398).Length, xml.LastIndexOf(StringDecoder.GetString(1410)) - xml.IndexOf(StringDecoder.GetString(1424)) - StringDecoder.GetString(1436).Length))
            rsaParams.DQ = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1448)) + StringDecoder.GetString(1460).Length, xml.LastIndexOf(StringDecoder.GetString(1472)) - xml.IndexOf(StringDecoder.GetString(1486)) - StringDecoder.GetString(1498).Length))
            rsaParams.InverseQ = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1510)) + StringDecoder.GetString(1534).Length, xml.LastIndexOf(StringDecoder.GetString(1558)) - xml.IndexOf(StringDecoder.GetString(1584)) - StringDecoder.GetString(1608).Length))
            rsaParams.D = Convert.FromBase64String(xml.Substring(xml.IndexOf(StringDecoder.GetString(1632)) + StringDecoder.GetString(1642).Length, xml.LastIndexOf(StringDecoder.GetString(1652)) - xml.IndexOf(StringDecoder.GetString(1664)) - StringDecoder.GetString(1674).Length))
            ' Importing replaces the generated 1024-bit key, so the result's size follows the
            ' imported modulus.
            rsaProvider.ImportParameters(rsaParams)
            Return rsaProvider
        End Function

        'Determine if the string is a valid key
        Public Shared Function IsValidKey(ByVal keyText As String) As Boolean
            ' A Nothing argument throws here, outside the Try. All later failures return False,
            ' and no state is changed.
            Dim text As String = keyText.Trim()
            Dim result As Boolean
            Try
                ' Any 32-character string passes, because masking each character to its low byte
                ' cannot fail. For example, U+0100 becomes 0.
                If text.Length = 32 Then
                    Dim keyBytes As Byte() = New Byte(31) {}
                    For i As Integer = 0 To 31
                        keyBytes(i) = CByte(AscW(text.ToCharArray()(i)) And &HFF)
                    Next
                    result = True
                ElseIf text.Length = 96 Then
                    Dim keyBytes As Byte() = New Byte(31) {}
                    For i As Integer = 0 To 31
                        keyBytes(i) = Convert.ToByte(text.Substring(i * 3, 3))
                    Next
                    result = True
                Else
                    ' An empty string lands here and returns False, since splitting it yields no
                    ' parts(1). LoadKey instead treats empty text as a request for new material.
                    ' The length of the decoded block is not checked.
                    Dim parts As String() = text.Split(New Char() {"|"c})
                    Convert.FromBase64String(parts(0))
                    Dim rsaXml As String = parts(1)
                    RsaFromXml(rsaXml)
                    result = True
                End If
            Catch
                result = False
            End Try
            Return result
        End Function

        'Create a key instance from a string
        Friend Sub LoadKey(ByVal keyText As String)
            ' A Nothing argument throws here, before the Try and its reset.
            keyText = keyText.Trim()
            Try
                'check if the key passed is empty
                If keyText = String.Empty Then
                    Dim rng As New RNGCryptoServiceProvider()
                    m_KeyBytes = New Byte(31) {}
                    rng.GetBytes(m_KeyBytes)
                    SetRsa(New RSACryptoServiceProvider(2048))
                    Try
                        m_RsaXml = GetRsa().ToXmlString(True)
                    Catch 'ignore all exceptions
                    End Try
                    m_HexEncoded = False
                ElseIf keyText.Length = 0 Then
                    Dim rng2 As New RNGCryptoServiceProvider()
                    m_KeyBytes = New Byte(31) {}
                    rng2.GetBytes(m_KeyBytes)
                    SetRsa(New RSACryptoServiceProvider(2048))
                    Try
                        m_RsaXml = GetRsa().ToXmlString(True)
                    Catch 'ignore all exceptions
                    End Try
                    m_HexEncoded = False
                ElseIf keyText.Length = 32 Then
                    ' Each character contributes its low byte. m_Rsa, m_RsaXml and m_HexEncoded
                    ' keep their previous values.
                    m_KeyBytes = New Byte(31) {}
                    For i As Integer = 0 To 31
                        m_KeyBytes(i) = CByte(AscW(keyText.ToCharArray()(i)) And &HFF)
                    Next
                ElseIf keyText.Length = 96 Then
                    m_KeyBytes = New Byte(31) {}
                    For i As Integer = 0 To 31
                        ' Each 3-digit group is one decimal byte: "007" gives 7 and "255" gives
                        ' 255. "256" or non-digits throw through the Catch below to the caller.
                        m_KeyBytes(i) = Convert.ToByte(keyText.Substring(i * 3, 3))
                    Next
                    m_HexEncoded = True
                Else
                    m_HexEncoded = False
                    ' Same text layout as LoadKeyFile: the base64 block before "|" and the RSA XML
                    ' after it.
                    Dim parts As String() = keyText.Split(New Char() {"|"c})
                    m_KeyBytes = Convert.FromBase64String(parts(0))
                    m_RsaXml = parts(1)
                    SetRsa(New RSACryptoServiceProvider(1024))
                    SetRsa(RsaFromXml(m_RsaXml))
                End If
            Catch
                ' On any failure the instance is reset to a new random block and pair before
                ' rethrowing, so no partly loaded values remain.
                Dim rng3 As New RNGCryptoServiceProvider()
                m_KeyBytes = New Byte(31) {}
                rng3.GetBytes(m_KeyBytes)
                SetRsa(New RSACryptoServiceProvider(2048))
                Try
                    m_RsaXml = GetRsa().ToXmlString(True)
                Catch 'ignore all exceptions
                End Try
                m_HexEncoded = False
                ' A bare Throw rethrows the original exception with its stack trace.
                Throw
            End Try
        End Sub

        'Save the key data as a text file
        Friend Sub SaveKeyFile(ByVal fileName As String)
            Using writer As New StreamWriter(fileName)
                ' Base64 of a 32-byte block is 44 characters, so such a saved file exceeds 32
                ' bytes and LoadKeyFile reads it back through the text path.
                writer.Write(Convert.ToBase64String(m_KeyBytes) & StringDecoder.GetString(1684) & m_RsaXml)
            End Using
        End Sub

        'Function that converts return (keyblock + RSA key) to string
        Public Overrides Function ToString() As String
            ' Builds the same base64-plus-XML layout as SaveKeyFile, using its own separator
            ' string.
            Return Convert.ToBase64String(m_KeyBytes) & StringDecoder.GetString(1690) & m_RsaXml
        End Function

        'Function that converts return (keyblock + RSA key) to an encoded string
        Public Function ToEncodedString() As String
            Return Convert.ToBase64String(m_KeyBytes) & StringDecoder.GetString(1696) & m_RsaXml
        End Function

        'Holds the keyblock itself
        Public Function GetKeyBytes() As Byte()
            ' Returns the live array, not a copy, so a caller's changes alter this key.
            Return m_KeyBytes
        End Function

        Public Sub SetKeyBytes(ByVal value As Byte())
            ' Stores the reference with no length check. Nothing here forces 32 bytes.
            m_KeyBytes = value
        End Sub

        'Saves the encoding flag of the keyblock
        Public Function GetHexEncoded() As Boolean
            Return m_HexEncoded
        End Function

        Public Sub SetHexEncoded(ByVal value As Boolean)
            m_HexEncoded = value
        End Sub

        'Holds the RSA key as XML
        Public Function GetRsaXml() As String
            Return m_RsaXml
        End Function

        Public Sub SetRsaXml(ByVal value As String)
            ' Changes only the text. m_Rsa keeps its old key until a load rebuilds it from XML.
            m_RsaXml = value
        End Sub

        'Reads a file into a byte array
        Private Shared Function ReadFileBytes(ByVal fileName As String) As Byte()
            Dim data As Byte() = Nothing
            Dim stream As FileStream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Try
                ' The buffer is sized to the whole file, so CInt limits the file to
                ' Integer.MaxValue bytes. Finally closes the stream even if the read throws.
                data = New Byte(CInt(stream.Length) - 1) {}
                stream.Read(data, 0, data.Length)
            Finally
                stream.Close()
            End Try
            Return data
        End Function

        'Holds the RSA private key
        Public Function GetRsa() As RSA
            ' The first call creates a default RSA key when no constructor or load set one.
            If m_Rsa Is Nothing Then
                m_Rsa = RSA.Create()
            End If
            Return m_Rsa
        End Function

        Public Sub SetRsa(ByVal value As RSA)
            m_Rsa = value
        End Sub

        'Sign data with the RSA key
        Friend Shared Function SignData(ByVal rsaKey As RSA, ByVal data As Byte()) As Byte()
            ' The data is hashed first, and the formatter signs that hash rather than the data.
            ' The algorithm named to SetHashAlgorithm chooses the identifier placed in the PKCS#1
            ' padding.
            Dim hash As HashAlgorithm = HashAlgorithm.Create(StringDecoder.GetString(1712))
            hash.Initialize()
            Dim hashValue As Byte() = hash.ComputeHash(data)
            Dim formatter As New RSAPKCS1SignatureFormatter(rsaKey)
            formatter.SetHashAlgorithm(StringDecoder.GetString(1722))
            Return formatter.CreateSignature(hashValue)
        End Function

        'Verify a signature with the RSA key
        Friend Shared Function VerifyData(ByVal rsaKey As RSA, ByVal data As Byte(), ByVal signature As Byte()) As Boolean
            ' Repeats SignData's hashing, so verification succeeds only when both hash names agree
            ' with those used to sign. A mismatched signature returns False.
            Dim hash As HashAlgorithm = HashAlgorithm.Create(StringDecoder.GetString(1732))
            hash.Initialize()
            Dim hashValue As Byte() = hash.ComputeHash(data)
            Dim deformatter As New RSAPKCS1SignatureDeformatter(rsaKey)
            deformatter.SetHashAlgorithm(StringDecoder.GetString(1742))
            Return deformatter.VerifySignature(hashValue, signature)
        End Function
    End Class
End Namespace
