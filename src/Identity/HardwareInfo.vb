Imports System.IO
Imports System.Security.Cryptography

Namespace Identity
    ''' <summary>
    ''' This machine's hardware ID and the state of its licence file (the file LoadSettingsOrDefault
    ''' looks for). The ID is built from values that read the same on every run and under Mono.
    ''' </summary>
    Friend NotInheritable Class HardwareInfo
        ''' <summary>
        ''' The path joins StartupPath and the file name with a literal backslash rather than
        ''' Path.Combine.
        ''' </summary>
        Private Shared ReadOnly Property LicensePath As String
            Get
                Return Application.StartupPath & "\WatchIt.ini"
            End Get
        End Property

        ''' <summary>
        ''' Each call builds a new generator and rereads the file, so nothing is cached. If the file
        ''' is missing, LoadLicenseFromFile reads nothing and the fields keep their defaults.
        ''' </summary>
        Private Shared Function LoadLicense() As LicenseGenerator
            Dim license As New LicenseGenerator(My.Resources.Secure_FUM)
            license.LoadLicenseFromFile(LicensePath)
            Return license
        End Function

        ''' <summary>
        ''' Each chosen part ends with "|", except MAC addresses, which are joined with no
        ''' separator. Only the first 10 of SHA1's 20 bytes are kept, so "AB-CD-…" minus dashes
        ''' gives 20 upper-case hex characters. With every flag False, the empty string is hashed.
        ''' </summary>
        Public Shared Function GetHardwareId(ByVal board As Boolean, ByVal cpu As Boolean, ByVal hdd As Boolean, ByVal mac As Boolean) As String
            Dim parts As String = ""
            If board Then parts &= Environment.MachineName & "|"
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so one machine gives two
            ' IDs depending on how the process runs.
            If cpu Then parts &= Environment.ProcessorCount & "|" & IntPtr.Size & "|"
            ' Adding or removing a drive letter changes this part and so the ID.
            If hdd Then parts &= String.Join(",", Environment.GetLogicalDrives()) & "|"
            If mac Then
                For Each adapter In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                    parts &= adapter.GetPhysicalAddress().ToString
                Next
            End If
            Using sha As SHA1 = SHA1.Create()
                Dim hash As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(parts))
                Return BitConverter.ToString(hash, 0, 10).Replace("-", "")
            End Using
        End Function

        Public Shared Function GeneratePermanentEncryptedKey(ByVal board As Boolean, ByVal cpu As Boolean, ByVal hdd As Boolean, ByVal mac As Boolean) As String
            Return GetHardwareId(board, cpu, hdd, mac)
        End Function

        Public Shared Function GetPreferredHardwareInfo() As String
            ' MAC addresses are left out. License_Key_Value, Get_PC_License and GetHardwareStamp
            ' all return this same value.
            Return GetHardwareId(True, True, True, False)
        End Function

        Public Shared Function License_Key_Value() As String
            Return GetPreferredHardwareInfo()
        End Function

        Public Shared Function Get_PC_License() As String
            Return GetPreferredHardwareInfo()
        End Function

        Public Shared Function GetHardwareStamp() As String
            Return GetPreferredHardwareInfo()
        End Function

        ''' <summary>
        ''' The licence is valid only when the vendor's key (resource Secure_FUM) signs this
        ''' machine's hardware ID in the licence file.
        ''' </summary>
        Public Shared Function IsLicenseValid() As Boolean
            Dim license As LicenseGenerator = LoadLicense()
            ' A missing Signature entry becomes "", which IsSignedFor rejects at once.
            Return license.IsSignedFor(GetPreferredHardwareInfo(), CStr(If(license.KeyValueTable("Signature"), "")))
        End Function

        Public Shared Function GetLicenseSettings() As SortedList
            Return LoadLicense().KeyValueTable
        End Function

        Public Shared Function GetRemainingDays() As Integer
            If Not File.Exists(LicensePath) Then Return 0
            ' Age counts from the file's creation time. CInt rounds to even, so 2.5 days counts as
            ' 2. Val turns non-numeric Evaluation_Time into 0, and Math.Max keeps the result at or
            ' above 0.
            Dim used As Integer = CInt((Date.Now - File.GetCreationTime(LicensePath)).TotalDays)
            Return Math.Max(0, CInt(Val(LoadLicense().Evaluation_Time)) - used)
        End Function
    End Class
End Namespace
