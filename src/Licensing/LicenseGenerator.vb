Imports System.IO

''' <summary>
''' Trial_Days is the only member, so Evaluation_Type defaults to it.
''' </summary>
Public Enum EvaluationType
    Trial_Days
End Enum

''' <summary>
''' Writes named values and licence settings to a licence file, one "name=value" line each, and
''' reads them back. The vendor key is kept to check the file's signature (see HardwareInfo).
''' </summary>
Friend Class LicenseGenerator
    Private ReadOnly m_VendorKey As Byte()
    ''' <summary>
    ''' SortedList orders keys, so CreateLicenseFile writes table lines in sorted key order.
    ''' </summary>
    Public ReadOnly KeyValueTable As New SortedList
    Public HardwareID As String = ""
    Public Hardware_Enabled, HardwareID_Board, HardwareID_CPU, HardwareID_HDD, HardwareID_MAC As Boolean
    Public Evaluation_Enabled, Individual_Licensing_Behaviour, Number_Of_Uses_Enabled As Boolean
    Public Expiration_Date_Enabled, Number_Of_Instances_Enabled As Boolean
    Public Evaluation_Type As EvaluationType
    Public Evaluation_Time As String = ""

    Public Sub New(ByVal key As Byte())
        m_VendorKey = key
    End Sub

    Public Sub AddAdditonalLicenseInformation(ByVal name As String, ByVal value As Object)
        ' Nothing is stored as "", so CreateLicenseFile never calls ToString on Nothing. An
        ' existing name is overwritten.
        KeyValueTable(name) = If(value Is Nothing, "", value.ToString)
    End Sub

    Public Sub CreateLicenseFile(ByVal path As String)
        Dim lines As New List(Of String)
        For Each name As String In KeyValueTable.Keys
            lines.Add(name & "=" & KeyValueTable(name).ToString)
        Next
        ' The three fixed fields follow the table lines. LoadLicenseFromFile sends them back to
        ' their fields, not the table.
        lines.Add("HardwareID=" & HardwareID)
        lines.Add("Evaluation_Enabled=" & Evaluation_Enabled.ToString)
        lines.Add("Evaluation_Time=" & Evaluation_Time)
        ' WriteAllLines replaces any existing file at the path.
        File.WriteAllLines(path, lines.ToArray)
    End Sub

    Public Sub LoadLicenseFromFile(ByVal path As String)
        If Not File.Exists(path) Then Return
        For Each line As String In File.ReadAllLines(path)
            Dim at As Integer = line.IndexOf("="c)
            ' Lines with no "=", or with "=" first, are skipped. The value is everything after the
            ' first "=", so "a=b=c" gives name "a" and value "b=c".
            If at <= 0 Then Continue For
            Dim name As String = line.Substring(0, at), value As String = line.Substring(at + 1)
            Select Case name
                Case "HardwareID" : HardwareID = value
                ' CBool reads the "True" or "False" that CreateLicenseFile writes. Text that is
                ' neither a Boolean nor a number throws.
                Case "Evaluation_Enabled" : Evaluation_Enabled = CBool(value)
                Case "Evaluation_Time" : Evaluation_Time = value
                ' Every other name, Signature included, goes into the table, and a later line with
                ' the same name replaces an earlier one.
                Case Else : KeyValueTable(name) = value
            End Select
        Next
    End Sub

    ''' <summary>
    ''' True only when the vendor's key is present and signs this file's HardwareID for this machine.
    ''' </summary>
    Public Function IsSignedFor(ByVal hardwareId As String, ByVal signature As String) As Boolean
        ' The signature is checked against this file's HardwareID, which must also equal the ID
        ' passed in. FromBase64String throws on text that is not Base64.
        If m_VendorKey Is Nothing OrElse m_VendorKey.Length = 0 OrElse signature = "" Then Return False
        Using rsa As New System.Security.Cryptography.RSACryptoServiceProvider()
            rsa.ImportCspBlob(m_VendorKey)
            Return HardwareID = hardwareId AndAlso rsa.VerifyData(System.Text.Encoding.UTF8.GetBytes(HardwareID), "SHA1", Convert.FromBase64String(signature))
        End Using
    End Function
End Class
