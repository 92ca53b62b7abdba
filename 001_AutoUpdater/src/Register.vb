Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Management

Public Class Register
    ''' <summary>
    ''' These shared fields back the properties below, so each value is one per process and not per
    ''' instance.
    ''' </summary>
    Private Shared strActName As String
    Private Shared strActKey As String
    Private Shared strExpDate As String
    ''' <summary>
    ''' Only the first or last 8 characters of this constant are ever used as a key, because DES
    ''' keys and IVs must be exactly 8 bytes. The left part keys the outer layer of the stored data;
    ''' the right part keys the machine number.
    ''' </summary>
    Private Const publicKey As String = "PLACEHOLDER-ENCRYPTION-KEY"

    Public Shared Property ActName() As String
        Get
            Return strActName
        End Get
        Set(value As String)
            strActName = value
        End Set
    End Property

    Public Shared Property ActKey() As String
        Get
            Return strActKey
        End Get
        Set(value As String)
            strActKey = value
        End Set
    End Property

    Public Shared Property ExpDate() As String
        Get
            Return strExpDate
        End Get
        Set(value As String)
            strExpDate = value
        End Set
    End Property

    ''' <summary>
    ''' GetRegInfo fills this through its ByRef argument: RegKey gets the registered name and
    ''' ExpDate the full decrypted key text.
    ''' </summary>
    Public Structure UserInfo
        Public RegKey As String
        Public ExpDate As String
    End Structure

    ''' <summary>
    ''' Has no As clause, so the result is typed Object, which is why callers wrap it in CStr. The
    ''' result is the first non-empty PNPDeviceID, cut after its last backslash. Any WMI failure
    ''' yields an empty string.
    ''' </summary>
    Public Shared Function GetHardiskNumber()
        Dim query As ManagementObjectSearcher = New ManagementObjectSearcher("Select * from Win32_DiskDrive")
        Dim dd As ManagementBaseObject
        Dim hdid As String = ""
        Try
            For Each dd In query.Get

                If dd.GetPropertyValue("PNPDeviceID") IsNot Nothing Then
                    hdid = dd.GetPropertyValue("PNPDeviceID").ToString
                End If
                If hdid <> "" Then
                    Exit For
                End If
            Next
            query.Dispose()
        Catch ex As Exception
            hdid = ""
        End Try
        If hdid <> "" Then
            ' InStrRev gives 0 when there is no backslash, so Mid starts at 1 and keeps the whole
            ' ID. "A\B\XYZ" becomes "XYZ".
            hdid = Mid(hdid, InStrRev(hdid, "\") + 1)
        End If
        Return hdid
    End Function

    ''' <summary>
    ''' Returns the GUID property of the first physical adapter that has one, not a formatted MAC
    ''' address, or an empty string on failure.
    ''' </summary>
    Public Shared Function GetMacNumber()
        Dim query As ManagementObjectSearcher = New ManagementObjectSearcher("Select * from Win32_NetworkAdapter Where PhysicalAdapter = true")
        Dim dd As ManagementBaseObject
        Dim strMac As String = ""
        Try
            For Each dd In query.Get

                If dd.GetPropertyValue("GUID") IsNot Nothing Then
                    strMac = dd.GetPropertyValue("GUID").ToString
                End If
                If strMac <> "" Then
                    Exit For
                End If
            Next
            query.Dispose()
        Catch ex As Exception
            strMac = ""
        End Try
        Return strMac
    End Function

    Public Shared Function GetCPUNumber()
        Dim query As ManagementObjectSearcher = New ManagementObjectSearcher("Select * from Win32_Processor")
        Dim dd As ManagementBaseObject
        Dim strCpu As String = ""
        Try
            For Each dd In query.Get

                If dd.GetPropertyValue("ProcessorId") IsNot Nothing Then
                    strCpu = dd.GetPropertyValue("ProcessorId").ToString
                End If
                If strCpu <> "" Then
                    Exit For
                End If
            Next
            query.Dispose()
        Catch ex As Exception
            strCpu = ""
        End Try
        Return strCpu
    End Function
    Public Shared Function GetComputerName() As String
        Dim value As String
        Try
            value = My.Computer.Name
        Catch ex As Exception
            value = System.Environment.MachineName
        End Try
        Return value
    End Function
    Public Shared Function GetMachineNumber()
        Dim StrNum As String = ""
        ' The disk ID is cached in the user registry so that later calls skip the WMI query. An
        ' empty ID is written too, so in that case every call queries again.
        StrNum = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\", "LocalMachine", ""))
        If StrNum = "" Then
            StrNum = CStr(GetHardiskNumber())
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\", "LocalMachine", StrNum)
        End If
        If StrNum = "" Then
            StrNum = publicKey
        End If
        ' The result is uppercase hex from Encrypt and is at least 16 characters, since padding
        ' fills at least one 8-byte block. Callers use its last 8 hex characters as the
        ' per-machine key.
        StrNum = Encrypt(StrNum, Right(publicKey, 8))
        Return StrNum
    End Function

    ''' <summary>
    ''' Returns the text after the comma in the decrypted key on success. It returns "-1" when the
    ''' file is missing, the licence has expired or the hash does not match. It returns "False" when
    ''' the data is malformed or any step throws.
    ''' </summary>
    Public Shared Function GetRegInfo(ByRef _UserInfo As UserInfo) As String
        Dim strReg As String = ""
        Dim strMac As String = ""
        Dim strRegInfo As String = ""
        Dim strInfo() As String
        Dim strKey As String
        Dim curMac As String
        Dim strName As String
        Dim strDate() As String
        Dim fsRegInfo As FileStream
        Dim brRegInfo As BinaryReader
        strRegInfo = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' The file holds one length-prefixed UTF-16 string, written in BinaryWriter format, which
        ' ReadString below expects.
        strRegInfo = strRegInfo & "\PRIDETO\Reg\config.bat"
        Try
            If File.Exists(strRegInfo) = True Then
                strMac = CStr(GetMachineNumber())
                If strMac <> "" Then

                    fsRegInfo = New FileStream(strRegInfo, FileMode.Open)
                    brRegInfo = New BinaryReader(fsRegInfo, System.Text.Encoding.Unicode)
                    strReg = brRegInfo.ReadString()
                    brRegInfo.Close()
                    brRegInfo.Dispose()
                    fsRegInfo.Close()
                    fsRegInfo.Dispose()
                    strReg = Decrypt(strReg, Left(publicKey, 8))
                    If InStr(strReg, vbNullChar) > 0 Then

                        ' The inner fields are hex from Encrypt and can never contain a NUL. The
                        ' expected order is machine number, name, key ("date,value") and a Base64
                        ' SHA-1 hash.
                        strInfo = strReg.Split(CChar(vbNullChar))
                    Else
                        Return CStr(False)
                    End If
                    If strInfo.Length <> 4 Then
                        Return CStr(False)
                    End If
                    ' These fields were encrypted with the machine number. A file written on a
                    ' machine with a different number decrypts to other text or throws, so it ends
                    ' in "-1" or "False".
                    strKey = Decrypt(strInfo(2), Right(strMac, 8))
                    curMac = Decrypt(strInfo(0), Right(strMac, 8))
                    strName = Decrypt(strInfo(1), Right(strMac, 8))
                    strDate = strKey.Split(CChar(","))
                    If IsDate(strDate(0)) = False Then
                        Return CStr(False)
                    End If
                    ' DateDiff counts days from the expiry date to now, so the check passes up to
                    ' and including the expiry day. The day after gives 1 and is rejected.
                    If DateDiff(DateInterval.Day, CDate(strDate(0)), Now()) <= 0 Then
                        ' The hash covers all three fields plus the current machine number, so
                        ' editing any field or moving the file to another machine changes it.
                        strReg = curMac + strName + strKey + strMac
                        strReg = SHAEncrypt(strReg)
                        If (String.CompareOrdinal(strInfo(3), strReg) = 0) Then
                            Try
                                ' Both fields are set before strDate(1) is read. If the key has no
                                ' comma, the IndexOutOfRange lands in the inner Catch, and the
                                ' caller gets "-1" with _UserInfo already filled.
                                _UserInfo.RegKey = strName
                                _UserInfo.ExpDate = strKey
                                Return strDate(1)
                            Catch ex As Exception
                                Return "-1"
                            End Try
                        Else
                            Return "-1"

                        End If
                    Else
                        '过期
                        Return "-1"
                    End If
                Else
                    '机器码失败
                    Return "-1"
                End If
            Else
                Return CStr(-1)
            End If
        Catch ex As Exception
            Return CStr(False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored date and sets out_tick to the stored count. Any missing, malformed or
    ''' undecryptable entry gives out_tick = -1 and DateTime.Now instead.
    ''' </summary>
    Public Shared Function GetAuthHisInfo(ByRef out_tick As Integer) As DateTime
        Dim strinfo As String
        Dim strMac As Object
        Dim strPwdCode() As String
        Dim strPwd As String
        Dim tick As Integer
        Dim strddl As String
        Try
            strMac = GetMachineNumber()
            If strMac <> "" Then

                strinfo = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\", "AuthHis", ""))
                If strinfo = "" Then
                    out_tick = -1
                    Return DateTime.Now
                End If

                strPwd = Decrypt(strinfo, Left(publicKey, 8))
                ' The split on a comma is safe because both inner parts are hex and contain no
                ' commas.
                strPwdCode = strPwd.Split(CChar(","))
                If strPwdCode.Length <> 2 Then
                    out_tick = -1
                    Return DateTime.Now
                Else
                    ' CInt throws if the decrypted text is not numeric; the outer Catch turns that
                    ' into the -1 result.
                    tick = CInt(Decrypt(strPwdCode(0), Right(CStr(strMac), 8)))
                    strddl = Decrypt(strPwdCode(1), Right(CStr(strMac), 8))
                    If IsDate(strddl) = False Then
                        out_tick = -1
                        Return DateTime.Now
                    Else
                        out_tick = tick
                        Return DateTime.Parse(strddl)
                    End If

                End If
            Else
                '机器码失败
                out_tick = -1
                Return DateTime.Now
            End If
        Catch ex As Exception
            out_tick = -1
            Return DateTime.Now
        End Try
    End Function

    ''' <summary>
    ''' Mirrors GetAuthHisInfo: each value is encrypted with the machine key, joined with a comma,
    ''' then encrypted again with the left key half.
    ''' </summary>
    Public Shared Function SetAuthHisInfo(_tick As Integer, lastdate As DateTime) As Boolean
        Dim strinfo As String
        Dim strMac As Object
        Dim strPwdCode As String
        Dim strPwd As String
        Try
            strMac = GetMachineNumber()
            If strMac <> "" Then

                strPwd = _tick.ToString
                strPwdCode = Encrypt(strPwd, Right(CStr(strMac), 8))
                ' ToString uses the current culture and GetAuthHisInfo parses with DateTime.Parse,
                ' so the round trip assumes the same culture on both sides.
                strPwd = lastdate.ToString
                strPwd = Encrypt(strPwd, Right(CStr(strMac), 8))

                strPwd = strPwdCode & "," & strPwd
                strinfo = Encrypt(strPwd, Left(publicKey, 8))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\PRIDETO\Office\Addin\", "AuthHis", strinfo)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Shared Function EncryptPassword(ByVal password As String) As String
        Return Encrypt(password, Left(publicKey, 8))
    End Function

    Public Shared Function DecryptPassword(ByVal password As String) As String
        Return Decrypt(password, Left(publicKey, 8))
    End Function

    ''' <summary>
    ''' DES is used here with its default CBC mode and PKCS7 padding, with the same 8 bytes as key
    ''' and IV. Setting Key throws unless sKey gives exactly 8 ASCII bytes. For example, 5 UTF-8
    ''' bytes pad to one block and return 16 hex characters.
    ''' </summary>
    Private Shared Function Encrypt(ByVal pToEncrypt As String, ByVal sKey As String) As String
        Dim des As New DESCryptoServiceProvider
        ' 把字符串放入byte数组
        Dim inputByteArray() As Byte
        inputByteArray = Encoding.UTF8.GetBytes(pToEncrypt)

        '建立加密对象的密钥和偏移量，此值重要，不能修改
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New System.IO.MemoryStream
        Dim cs As New CryptoStream(ms, des.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Dim ret As New StringBuilder
        Dim b As Byte
        For Each b In ms.ToArray()
            ret.AppendFormat("{0:X2}", b)
        Next
        Return ret.ToString()
    End Function

    Private Shared Function Decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String

        Dim des As New DESCryptoServiceProvider()
        '把字符串放入byte数组
        Dim len As Integer
        Dim inputByteArray() As Byte

        ' Because / yields a Double, the result is rounded into the Integer. An even-length input
        ' of 16 characters gives 7, so the loop reads 8 bytes at offsets 0, 2, …, 14.
        len = pToDecrypt.Length / 2 - 1
        ReDim inputByteArray(len)

        Dim x, i As Integer
        For x = 0 To len
            ' Each pair of characters is parsed as base-16, so non-hex text throws FormatException
            ' back to the caller.
            i = Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16)
            inputByteArray(x) = CType(i, Byte)
        Next

        '建立加密对象的密钥和偏移，与加密时相同
        des.Key = ASCIIEncoding.ASCII.GetBytes(sKey)
        des.IV = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim ms As New System.IO.MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock strips the PKCS7 padding and throws if it is invalid, which is what
        ' usually happens with a wrong key.
        cs.FlushFinalBlock()

        Return System.Text.Encoding.UTF8.GetString(ms.ToArray())

    End Function

    Private Shared Function SHAEncrypt(ByVal SourceStr As String) As String
        Dim Result() As Byte
        Dim SHA As System.Security.Cryptography.SHA1CryptoServiceProvider = New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim SourceByte() As Byte
        ' The hash is taken over UTF-16 bytes, so it only matches hashes computed with the same
        ' encoding. The 20-byte SHA-1 digest becomes a 28-character Base64 string, which
        ' GetRegInfo compares ordinally.
        SourceByte = System.Text.Encoding.Unicode.GetBytes(SourceStr)
        Result = SHA.ComputeHash(SourceByte)
        SHA.Clear()
        SHAEncrypt = Convert.ToBase64String(Result)
    End Function

End Class
