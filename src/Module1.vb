Imports System.Runtime.InteropServices
Imports SpeechLib
Imports System.IO
Imports System.Threading

Module Module1
    ''' <summary>
    ''' The single speech engine shared by this module; WithEvents lets its events be handled, and
    ''' mythreadrun waits on its speak-complete handle.
    ''' </summary>
    Public WithEvents Vox As New SpVoice
    Public InervalT As String = ". "
    ''' <summary>
    ''' Slots 0 to 13 are filled and joined by GeneraterSN; slot 14 is never read there.
    ''' </summary>
    Public Machno(14) As String
    Public pcMemoryB As Long = 100

    ''' <summary>
    ''' The ANSI profile-file reader writes into a caller-supplied string buffer. ReadOneString
    ''' passes an Integer size, so this overload, not the Long one below, is the one it binds to.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String,
        ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Long
    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Long, ByVal lpFileName As String) As Long
    ''' <summary>
    ''' Returns nonzero when the key was written.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The API result passes through Boolean before being returned as Long, so success comes back
    ''' as -1 (CLng(True)) and failure as 0.
    ''' </summary>
    Public Function WriteOneString(ByVal section As String, ByVal key As String, ByVal value As String, ByVal filename As String) As Long
        Dim charResult As String
        charResult = value & vbNullChar
        Dim flag As Boolean = WritePrivateProfileString(section, key, charResult, filename)
        Return flag
    End Function
    ''' <summary>
    ''' Reads one key from an INI-style file into a 1000-character buffer of spaces. A missing key
    ''' yields the empty default, so the caller gets "" rather than an error.
    ''' </summary>
    Public Function ReadOneString(ByVal section As String, ByVal key As String, ByVal Filename As String) As String
        Dim charResult As String
        charResult = New String(" ", 1000)
        Dim defaultStr As String = ""
        GetPrivateProfileString(section, key, defaultStr, charResult, 1000, Filename)
        Dim returnPos As Integer
        ' The API ends the value with a null character, so everything from the first null onward
        ' is unused buffer and is cut away before trimming.
        returnPos = InStr(charResult, vbNullChar)
        Return Trim(Left(charResult, returnPos - 1))
    End Function
    ''' <summary>
    ''' Returns one random character: a digit from 48 to 57 or an uppercase letter from 65 to 90,
    ''' since the upper bound of Random.Next is exclusive. Both are drawn every call and a 0/1 toss
    ''' picks which one is returned.
    ''' </summary>
    Public Function GenerateNoOrLetter()
        Dim mynumber As String
        Dim myletter As String
        Dim random As Random = New Random()
        mynumber = ChrW(random.Next(48, 58))
        myletter = ChrW(random.Next(65, 91))
        Dim noOrlet As Integer = random.Next(0, 2)
        Dim result As String
        If noOrlet = 0 Then ''数字
            result = mynumber
        Else ''字母
            result = myletter
        End If
        Return result
    End Function
    ''' <summary>
    ''' Encrypts text with DES and returns Base64. An empty key or IV falls back to built-in
    ''' 8-character defaults. Each must encode to exactly 8 UTF-8 bytes, or assigning Key/IV throws.
    ''' DecryptDes must be given the same pair.
    ''' </summary>
    Public Function EncryptDes(ByVal SourceStr As String, _
         Optional ByVal myKey As String = "", _
         Optional ByVal myIV As String = "") As String

        If String.IsNullOrEmpty(myKey) Then
            myKey = "JMKey888"
        End If
        If String.IsNullOrEmpty(myIV) Then
            myIV = "JMIvy999"
        End If

        ' DESCryptoServiceProvider defaults to CBC mode with PKCS7 padding, so output length is
        ' always a multiple of 8 bytes.
        Dim myDES As New System.Security.Cryptography.DESCryptoServiceProvider()
        myDES.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
        myDES.IV = System.Text.Encoding.UTF8.GetBytes(myIV)
        '创建内存流
        Dim mstream As New System.IO.MemoryStream()
        '应用加密数据
        Dim cstream As New System.Security.Cryptography.CryptoStream(mstream, myDES.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
        '新建一个流写入器
        Dim sWriter As New System.IO.StreamWriter(cstream)
        ' The writer encodes text as UTF-8 into the crypto stream. Flushing it first matters,
        ' because FlushFinalBlock must see every byte before it pads and emits the last block;
        ' without that the tail would be lost.
        sWriter.Write(SourceStr)
        sWriter.Flush()
        cstream.FlushFinalBlock()
        mstream.Flush()
        ' GetBuffer exposes the whole internal array, which can be longer than the data, so only
        ' Length bytes are encoded. Example: "hello" is 5 bytes, padded to 8, giving 12 Base64
        ' characters.
        Return Convert.ToBase64String(mstream.GetBuffer(), 0, mstream.Length)
    End Function
    ''' <summary>
    ''' Reverses EncryptDes: Base64-decode, then DES-decrypt with the same key/IV defaults. Null or
    ''' empty input is returned unchanged. Malformed Base64 throws FormatException, and a mismatched
    ''' key or IV usually fails the padding check with a CryptographicException.
    ''' </summary>
    Public Function DecryptDes(ByVal SourceStr As String, _
         Optional ByVal myKey As String = "", _
         Optional ByVal myIV As String = "") As String

        If String.IsNullOrEmpty(SourceStr) Then
            Return SourceStr
        End If
        If String.IsNullOrEmpty(myKey) Then
            myKey = "JMKey888"
        End If
        If String.IsNullOrEmpty(myIV) Then
            myIV = "JMIvy999"
        End If

        Dim iDES As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider
        '用来做加密的Key，必须为8位
        iDES.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
        '用来做加密的向量，也为8位，要与Key不同
        iDES.IV = System.Text.Encoding.UTF8.GetBytes(myIV)
        '待解密的字串先用base64解码
        Dim buffer As Byte() = System.Convert.FromBase64String(SourceStr)

        Dim Mstream As System.IO.MemoryStream = New System.IO.MemoryStream(buffer)
        Dim CStream As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(Mstream, iDES.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Read)
        Dim SReader As System.IO.StreamReader = New System.IO.StreamReader(CStream)
        ' ReadToEnd pulls all bytes through the decryptor; StreamReader's default UTF-8 decoding
        ' matches the writer used in EncryptDes.
        Return SReader.ReadToEnd
    End Function
    ''' <summary>
    ''' Applies one colour to a fixed group of 23 buttons on the Form1 default instance. The
    ''' parameter is the colour, despite its name.
    ''' </summary>
    Public Sub SettingButtonColor(ByVal sender As Color)
        Form1.Button1.BackColor = sender
        Form1.Button5.BackColor = sender
        Form1.Button6.BackColor = sender
        Form1.Button7.BackColor = sender
        Form1.Button8.BackColor = sender
        Form1.Button9.BackColor = sender
        Form1.Button3.BackColor = sender
        Form1.Button4.BackColor = sender
        Form1.Button10.BackColor = sender
        Form1.Button11.BackColor = sender
        Form1.Button14.BackColor = sender
        Form1.Button21.BackColor = sender
        Form1.Button34.BackColor = sender
        Form1.Button18.BackColor = sender
        Form1.Button17.BackColor = sender
        Form1.Button20.BackColor = sender
        Form1.Button41.BackColor = sender
        Form1.Button46.BackColor = sender
        Form1.Button47.BackColor = sender
        Form1.Button48.BackColor = sender
        Form1.Button49.BackColor = sender
        Form1.Button50.BackColor = sender
        Form1.Button51.BackColor = sender
    End Sub
    ''' <summary>
    ''' A separate group of ten buttons (Button23 to Button32), so it can be coloured independently
    ''' of SettingButtonColor's set.
    ''' </summary>
    Public Sub SettingShowButtonColor(ByVal sender As Color)
        Form1.Button23.BackColor = sender
        Form1.Button24.BackColor = sender
        Form1.Button25.BackColor = sender
        Form1.Button26.BackColor = sender
        Form1.Button27.BackColor = sender
        Form1.Button28.BackColor = sender
        Form1.Button29.BackColor = sender
        Form1.Button30.BackColor = sender
        Form1.Button31.BackColor = sender
        Form1.Button32.BackColor = sender
    End Sub
    ''' <summary>
    ''' Switches captions and fonts: 0 gives Chinese text with a Chinese font, 1 gives English text
    ''' with Times New Roman. Any other value changes nothing. The &amp; in each caption marks its
    ''' Alt-key mnemonic, for example Alt+1 for Button9.
    ''' </summary>
    Public Sub SettingButtonLang(ByVal sender As Integer)
        Dim SysFont As New System.Drawing.Font("Times New Roman", 9, FontStyle.Regular)
        Dim SysChineseFont As New System.Drawing.Font("仿宋_GB2312", 9, FontStyle.Regular)
        Select Case sender
            Case 0
                Form1.Button9.Text = "生成随机数    &1"
                Form1.Button5.Text = "生成随机日期  &2"
                Form1.Button6.Text = "生成随机时间  &3"
                Form1.Button7.Text = "生成字母/数字 &4"
                Form1.Button8.Text = "生成电话号码  &5"
                Form1.Button41.Text = "加减乘除运算  &6"
                ' Only this branch sets Button34's caption, so switching to 1 leaves whatever it
                ' already shows.
                Form1.Button34.Text = "ty/teen"
                Form1.Button3.Text = "暂停 &Q"
                Form1.Button4.Text = "继续 &W"
                Form1.Button11.Text = "停止 &S"
                Form1.Button21.Text = "开始阅读 &A"

                Form1.Label1.Font = SysChineseFont
                Form1.Label2.Font = SysChineseFont
                Form1.Label3.Font = SysChineseFont
                Form1.Label5.Font = SysChineseFont
                Form1.Label21.Font = SysChineseFont
                Form1.Label22.Font = SysChineseFont
                Form1.Label7.Font = SysChineseFont
                Form1.Label8.Font = SysChineseFont
                Form1.RadioButton1.Font = SysChineseFont
                Form1.Label1.Text = "整数"
                Form1.Label2.Text = "小数"
                Form1.Label3.Text = "位数"
                Form1.Label5.Text = "年份"
                Form1.Label21.Text = "时间"
                Form1.Label22.Text = "数字"
                Form1.Label7.Text = "字母"
                Form1.Label8.Text = "位数"
                Form1.RadioButton1.Text = "全部"

                Form1.Label9.Text = "慢"
                Form1.Label10.Text = "快"

            Case 1
                Form1.Button9.Text = "Decimal  &1"
                Form1.Button5.Text = "Date  &2"
                Form1.Button6.Text = "Time  &3"
                Form1.Button7.Text = "Word/No.  &4"
                Form1.Button8.Text = "Phone No.  &5"
                Form1.Button41.Text = "Calculation  &6"
                Form1.Button3.Text = "Pause  &Q"
                Form1.Button4.Text = "Resume &W"
                Form1.Button11.Text = "Stop  &S"
                Form1.Button21.Text = "Read  &A"
                Form1.Label1.Font = SysFont
                Form1.Label2.Font = SysFont
                Form1.Label3.Font = SysFont
                Form1.Label5.Font = SysFont
                Form1.Label21.Font = SysFont
                Form1.Label22.Font = SysFont
                Form1.Label7.Font = SysFont
                Form1.Label8.Font = SysFont
                Form1.RadioButton1.Font = SysFont
                Form1.Label1.Text = "Integer"
                Form1.Label2.Text = "Dec"
                Form1.Label3.Text = "Range"
                Form1.Label5.Text = "Range"
                Form1.Label21.Text = "Minute"
                Form1.Label22.Text = "No."
                Form1.Label7.Text = "Word"
                Form1.Label8.Text = "Longth"
                Form1.RadioButton1.Text = "All"
                Form1.Label9.Text = "Slow"
                Form1.Label10.Text = "Fast"

        End Select
    End Sub
    Public Sub Mode(ByVal sender As Integer)
        Select Case sender
            Case 0
            Case 1
        End Select
    End Sub
    ''' <summary>
    ''' Builds a 14-character machine string and shows it in TextBox6. Fixed letters sit in slots 1,
    ''' 2, 4, 6, 9 and 11. Processor-ID characters fill slots 3, 5, 10 and 13, and total-memory
    ''' digits fill slots 0, 7, 8 and 12. Fixed fallback characters are used when WMI returns
    ''' nothing.
    ''' </summary>
    Public Sub GeneraterSN()
        Dim sn As String = ""
        Dim CpuId As String
        Dim compSys As String
        Dim LenCPu As Integer

        Dim searcher2 As New System.Management.ManagementObjectSearcher( _
    "SELECT * FROM Win32_Processor")
        CpuId = ""
        ' With several processors, the last one enumerated wins.
        For Each queryObj As System.Management.ManagementObject In searcher2.Get()
            CpuId = queryObj("ProcessorId")
        Next
        Dim searcher As New System.Management.ManagementObjectSearcher( _
       "select * from Win32_ComputerSystem")
        compSys = ""
        For Each queryObj As Object In searcher.Get()
            ' The numeric memory size becomes its decimal digit string. Example: 17179869184 gives
            ' slot 12 = "4", 7 = "1", 0 = "6" and 8 = "8".
            compSys = queryObj("TotalPhysicalMemory")
        Next


        Machno(1) = "o"
        Machno(4) = "E"

        If CpuId <> "" Then
            LenCPu = Len(CpuId)
            ' Takes the 1st, 3rd, 5th and 4th characters from the end, so the ID must have at
            ' least five characters.
            Machno(13) = CpuId(LenCPu - 1)
            Machno(3) = CpuId(LenCPu - 3)
            Machno(5) = CpuId(LenCPu - 5)
            Machno(10) = CpuId(LenCPu - 4)
        Else
            Machno(13) = "z"
            Machno(3) = "v"
            Machno(5) = "j"
            Machno(10) = "R"
        End If

        Machno(2) = "Z"
        Machno(6) = "A"
        Machno(9) = "W"
        Machno(11) = "8"

        If compSys <> "" Then
            Dim lenCom As Integer
            lenCom = Len(compSys)
            Machno(12) = compSys(lenCom - 1)
            Machno(7) = compSys(lenCom - 3)
            Machno(0) = compSys(lenCom - 5)
            Machno(8) = compSys(lenCom - 6)
        Else
            Machno(12) = "M"
            Machno(7) = "P"
            Machno(0) = "Q"
            Machno(8) = "9"
        End If


        Dim i As Integer = 0
        Dim signn As String
        ' Joins slots 0 to 13 in index order. signn starts as Nothing, which & treats as an empty
        ' string.
        While i <= 13

            signn = signn & Machno(i)
            i = i + 1
        End While
        Form1.TextBox6.Text = signn

    End Sub
    ''' <summary>
    ''' Gets the current time from a web server's HTTP Date header and converts it to the "China
    ''' Standard Time" zone. Redirects are disabled so the first response's own headers are read.
    ''' Any exception yields a fixed 1970 date instead.
    ''' </summary>
    Public Function Getnettime() As Date

        Dim datst As String

        Try

            Dim objWebRequest As System.Net.HttpWebRequest
            Dim objWebResponse As System.Net.HttpWebResponse
            Dim turi As String = "http://www.baidu.com"

            objWebRequest = CType(System.Net.WebRequest.Create(turi), System.Net.HttpWebRequest)

            objWebRequest.AllowAutoRedirect = False

            objWebResponse = CType(objWebRequest.GetResponse, System.Net.HttpWebResponse)

            ' The header text is converted implicitly to a Date, then to UTC, and stored as text.
            ' The next conversion turns that text back into a Date.
            datst = TimeZoneInfo.ConvertTimeToUtc(objWebResponse.Headers("Date").ToString())
            objWebResponse.Close()

            Getnettime = TimeZoneInfo.ConvertTimeBySystemTimeZoneId(datst, TimeZoneInfo.Utc.Id, "China Standard Time")

        Catch ex As Exception
            ' Callers can compare against this fixed value to detect that the network time was
            ' unavailable.
            Getnettime = "1970/1/1 1:1:1"
        End Try

    End Function

    ' Turns a number into English
    Public Function NumtoEn(ByVal MyNumber As String) As String
        ' Holds the words for the three-digit group being converted on each pass.
        Dim Temp As Object
        Dim DecimalPlace As Object
        Dim Count As Object
        Dim Cents As String

        ' Indexed by group number from the right: 1 is the units group with no scale word, and 2
        ' to 5 are thousand to trillion. Indexes 6 to 9 are empty, so larger groups get no scale
        ' word.
        Dim Place(9) As String
        Place(2) = " Thousand "
        Place(3) = " Million "
        Place(4) = " Billion "
        Place(5) = " Trillion "

        '' Convert myNumber to a trimmed string.  
        MyNumber = Trim$(Str(MyNumber))

        'Find decimal place.  
        DecimalPlace = InStr(MyNumber, ".")

        '' Convert cents and set MyNumber to dollar amount.  
        If DecimalPlace > 0 Then
            ' Uses the first two digits after the point, padded with "00", so "12.5" gives "50"
            ' and then "Fifty".
            Cents = GetTens(Left$(Mid(MyNumber, DecimalPlace + 1) _
                    & "00", 2))
            MyNumber = Trim$(Left$(MyNumber, DecimalPlace - 1))
        End If

        Count = 1
        ' Peels three digits off the right each pass and prepends their words, so groups end up in
        ' reading order.
        Do While MyNumber <> ""

            '' Convert last 3 digits of MyNumber to English words.  
            Temp = GetHundreds(Right(MyNumber, 3))

            ' GetHundreds returns Nothing for an all-zero group, which equals "" here, so that
            ' group and its scale word are skipped. For example, the middle group of "1000005" is
            ' dropped.
            If Temp <> "" Then _
                NumtoEn = Temp & Place(Count) & NumtoEn

            If Len(MyNumber) > 3 Then
                ' Remove last 3 converted digits from MyNumber.  
                MyNumber = Left(MyNumber, Len(MyNumber) - 3)
            Else
                MyNumber = ""
            End If

            Count = Count + 1
        Loop

        If Cents <> "" Then NumtoEn = Trim(NumtoEn) & " And " & Trim(Cents) & " Cents"

        ' Clean up.  
        NumtoEn = Trim(NumtoEn)
        ' GetHundreds starts a group without hundreds with " And ", so "1234" becomes "And One
        ' Thousand Two Hundred And Thirty Four". This strips that leading word, giving "One
        ' Thousand Two Hundred And Thirty Four".
        If Mid(NumtoEn, 1, 3) = "And" Then NumtoEn = Trim(Mid(NumtoEn, 4))

    End Function

    ''' <summary>
    ''' Converts up to three digits, left-padded with zeros. A nonzero hundreds digit gives "X
    ''' Hundred", plus "And" when the tens or ones are nonzero. Otherwise the result starts with "
    ''' And ".
    ''' </summary>
    Public Function GetHundreds(ByVal MyNumber)
        Dim Result As String

        If Val(MyNumber) = 0 Then Exit Function
        MyNumber = Right("000" & MyNumber, 3)

        ' Convert the hundreds place.  
        If Mid(MyNumber, 1, 1) <> "0" Then
            ' For example, "300" gives "Three Hundred" and "305" gives "Three Hundred And Five".
            Result = GetDigit(Mid(MyNumber, 1, 1)) & If(Mid(MyNumber, 2) = "00", " Hundred", " Hundred And ")
        Else
            Result = " And "
        End If

        ' Convert the tens and ones place.  
        If Mid(MyNumber, 2, 1) <> "0" Then
            Result = Result & GetTens(Mid(MyNumber, 2))
        Else
            Result = Result & GetDigit(Mid(MyNumber, 3))
        End If

        GetHundreds = Result

    End Function

    ''' <summary>
    ''' Converts a two-character digit string. A leading 1 selects a teen word. Otherwise a tens
    ''' word is followed by GetDigit of the last character, so "05" gives "Five" and "00" gives "".
    ''' </summary>
    Public Function GetTens(ByVal TensText)
        Dim Result As String
        Result = ""           ' Null out the temporary function value.  

        If Val(Left(TensText, 1)) = 1 Then  ' If value between 10-19...  
            Select Case Val(TensText)
                Case 10 : Result = "Ten"
                Case 11 : Result = "Eleven"
                Case 12 : Result = "Twelve"
                Case 13 : Result = "Thirteen"
                Case 14 : Result = "Fourteen"
                Case 15 : Result = "Fifteen"
                Case 16 : Result = "Sixteen"
                Case 17 : Result = "Seventeen"
                Case 18 : Result = "Eighteen"
                Case 19 : Result = "Nineteen"
                Case Else
            End Select
        Else                                 ' If value between 20-99...  
            Select Case Val(Left(TensText, 1))
                Case 2 : Result = "Twenty "
                Case 3 : Result = "Thirty "
                Case 4 : Result = "Forty "
                Case 5 : Result = "Fifty "
                Case 6 : Result = "Sixty "
                Case 7 : Result = "Seventy "
                Case 8 : Result = "Eighty "
                Case 9 : Result = "Ninety "
                Case Else
            End Select
            Result = Result & GetDigit _
                        (Right(TensText, 1))  ' Retrieve ones place.  
        End If
        GetTens = Result
    End Function

    ''' <summary>
    ''' Maps 1 to 9 to words; zero and anything else give an empty string.
    ''' </summary>
    Public Function GetDigit(ByVal Digit)

        Select Case Val(Digit)
            Case 1 : GetDigit = "One"
            Case 2 : GetDigit = "Two"
            Case 3 : GetDigit = "Three"
            Case 4 : GetDigit = "Four"
            Case 5 : GetDigit = "Five"
            Case 6 : GetDigit = "Six"
            Case 7 : GetDigit = "Seven"
            Case 8 : GetDigit = "Eight"
            Case 9 : GetDigit = "Nine"
            Case Else : GetDigit = ""
        End Select

    End Function

    ''' <summary>
    ''' Shows the form, then starts three threads that each block on the voice's speak-complete
    ''' handle. Application.Run is reached only after all three Joins return.
    ''' </summary>
    Public Sub Main()
        Dim thread1 As Thread = New Thread(New ThreadStart(AddressOf mythreadrun))
        Dim thread2 As Thread = New Thread(New ThreadStart(AddressOf mythreadrun))

        Dim thread3 As Thread = New Thread(New ThreadStart(AddressOf mythreadrun))

        Form1.Show()
        thread1.Start()
        thread2.Start()
        thread3.Start()

        thread1.Join()
        thread2.Join()
        thread3.Join()
        Application.Run(Form1)
    End Sub

    Public Sub mythreadrun()

        Dim pHandle As Long

        Dim ret As Long

        ' SpeakCompleteEvent returns a Win32 event handle that is signalled when the voice
        ' finishes speaking.
        pHandle = Vox.SpeakCompleteEvent

        ' -1 means wait with no timeout; a return of 0 means the handle was signalled.
        ret = WaitForSingleObject(pHandle, -1)

        If ret = 0 Then
            ' First throws if no Form1 is open. BeginInvoke moves the focus change onto the thread
            ' that owns the form's controls.
            Dim shown = Application.OpenForms.OfType(Of Form1)().First()
            shown.BeginInvoke(Sub() shown.Button21.Focus())
        End If

    End Sub
    ''' <summary>
    ''' Blocks the calling thread until the handle is signalled or the timeout in milliseconds
    ''' passes.
    ''' </summary>
    Public Declare Function WaitForSingleObject Lib _
    "kernel32" (ByVal hHandle As IntPtr, ByVal _
    dwMilliseconds As Integer) As Integer

End Module
