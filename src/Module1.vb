Imports System.IO
Imports System.Security.Cryptography

Module Module1
    ''' <summary>
    ''' ANSI entry point of the INI reader. ReadOneString hands it a 1000-character string as the
    ''' output buffer, together with that size, and then cuts the result at the first null character
    ''' the API writes.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Long
#Region "API 函数"
    ''''''''''''''''''''''''''''''''''''''''''    API 函数    '''''''''''''''''''''''''''''''''''''''''''
    '   '得到windows目录',
    Private Declare Function GetWindowsDirectory& Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer$, ByVal nSize&)
    '   '读写ini文件' 注：读写ini文件时只能使用绝对路径',
    Private Declare Function WritePrivateProfileString& Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName$, ByVal lpKeyName$, ByVal lpString$, ByVal lpFileName$)
#End Region

    ''' <summary>
    ''' Returns the folder part of a full file name, up to and including the last backslash. For
    ''' example, "C:\a\b.txt" gives "C:\a\". An empty argument shows a message box, and End then
    ''' terminates the whole application.
    ''' </summary>
    Function PathGet(ByVal fileName As String)
        If fileName = "" Then
            MsgBox("文件名及路径不能为空！")
            End
        End If
        ' A bare file name has no folder part, so the result is an empty string rather than a
        ' path.
        If InStr(fileName, "\") = 0 Then Return ""
        Dim lastChar As String
        ' Characters are removed from the right until the removed one is a backslash. That
        ' backslash is stripped by the loop itself, so the next step puts it back.
        Do
            lastChar = Microsoft.VisualBasic.Right(fileName, 1)
            fileName = Left(fileName, Len(fileName) - 1)
        Loop Until lastChar = "\"
        fileName = fileName & "\"
        PathGet = fileName
    End Function
    ''' <summary>
    ''' Takes the text after the last backslash, then drops its final seven characters. For example,
    ''' "C:\a\report.txt" becomes "report.txt" and then "rep". Empty input ends the application, as
    ''' in PathGet.
    ''' </summary>
    Function StrTrim(ByVal fileName As String)
        If fileName = "" Then
            MsgBox("文件名及路径不能为空！")
            End
        End If
        Dim nextStart&
        nextStart = 1
        Do While nextStart <> 0
            fileName = Mid(fileName, nextStart)
            ' InStr returns 0 when no backslash is left, which makes nextStart 1. The next line
            ' turns that 1 into 0, and the loop stops with only the last path segment left.
            nextStart = InStr(fileName, "\") + 1
            If nextStart = 1 Then nextStart = nextStart - 1
        Loop
        ' If the last segment has fewer than seven characters, the length passed to Mid is
        ' negative and Mid throws.
        StrTrim = Mid(fileName, 1, Len(fileName) - 7)
    End Function
    ''' <summary>
    ''' Same backslash loop as StrTrim, but it returns the whole last path segment without cutting
    ''' it. For example, "C:\a\report.txt" gives "report.txt".
    ''' </summary>
    Function StrTrimX(ByVal fileName As String)
        If fileName = "" Then
            MsgBox("文件名及路径不能为空！")
            End
        End If
        Dim nextStart&
        nextStart = 1
        Do While nextStart <> 0
            fileName = Mid(fileName, nextStart)
            nextStart = InStr(fileName, "\") + 1
            If nextStart = 1 Then nextStart = nextStart - 1
        Loop
        StrTrimX = fileName
    End Function
    '读取ini上次路径文件
    Public Function WriteOneString(ByVal section As String, ByVal key As String, ByVal value As String, ByVal filename As String) As Long
        Dim strBuf As String
        strBuf = value & vbNullChar
        ' The API result is converted with CBool and then stored in the Long return value. A
        ' nonzero result therefore comes back as -1 and a failure as 0.
        WriteOneString = CBool(WritePrivateProfileString(section, key, strBuf, filename))
    End Function

    ''' <summary>
    ''' Returns the value stored under section and key in the INI file, trimmed of spaces. A missing
    ''' key gives an empty string, because the default "" makes the API write a null first.
    ''' </summary>
    Public Function ReadOneString(ByVal section As String, ByVal key As String, ByVal Filename As String) As String
        Dim strBuf As String
        Dim nullAt As Integer
        strBuf = New String(" ", 1000)
        GetPrivateProfileString(section, key, "", strBuf, 1000, Filename)
        ' The buffer starts as spaces, so the first null character marks where the API stopped
        ' writing.
        nullAt = InStr(strBuf, vbNullChar)
        ReadOneString = Trim(Left(strBuf, nullAt - 1))
    End Function

    '得到文件夹及其子文件夹中指定格式的所有文件
    Public Function GetAllFiles(ByVal folderPath As String, ByVal extension As String) As Long
        ' A Nothing folder returns the default 0 without touching the list.
        If folderPath Is Nothing Then Exit Function
        Dim di As New IO.DirectoryInfo(folderPath)
        Try
            ' On Windows a three-character extension pattern such as "*.doc" also matches longer
            ' extensions like ".docx". The exact suffix test below removes those extra matches.
            Dim aryFi As IO.FileInfo() = di.GetFiles("*" & extension)
            Dim fi As IO.FileInfo
            For Each fi In aryFi
                ' Skips files whose name has "~$" within its first three characters.
                If InStr(Mid(fi.Name, 1, 3), "~$") = 0 Then
                    ' Only the file name is lower-cased, so the extension argument must be given
                    ' in lower case, or nothing will match.
                    If LCase(Microsoft.VisualBasic.Right(fi.Name, Len(extension))) = extension Then
                        Form2.ListBox5.Items.Add(fi.FullName)
                    End If
                End If
            Next
            Dim dri As IO.DirectoryInfo
            For Each dri In di.GetDirectories()
                ' Recurses into each subfolder and adds its matches to the same list box. Each
                ' recursive call's return value is ignored, and a failure inside one subtree stops
                ' only that subtree.
                GetAllFiles(dri.FullName, extension)
            Next
            ' Returns 1 when the folder was fully listed. A missing folder or a denied folder
            ' falls into the empty Catch blocks, so the function returns 0 and whatever was
            ' already added stays in the list.
            Return 1
        Catch ex As IO.DirectoryNotFoundException
        Catch ex As UnauthorizedAccessException
        End Try
    End Function

    'SQL字符过滤
    Public Function Filter(ByVal value As String) As String
        ' Null or empty input comes back as String.Empty, never as Nothing.
        If String.IsNullOrEmpty(value) Then
            Return String.Empty
        End If

        value = value.Replace(";", String.Empty)
        value = value.Replace("'", String.Empty)
        value = value.Replace("&", String.Empty)
        ' "%20" is removed before the single "%", so "a%20b" becomes "ab" and not "a20b". The
        ' later steps also strip full-width punctuation and every space.
        value = value.Replace("%20", String.Empty)
        value = value.Replace("--", String.Empty)
        value = value.Replace("==", String.Empty)
        value = value.Replace("<", String.Empty)
        value = value.Replace(">", String.Empty)
        value = value.Replace("%", String.Empty)
        value = value.Replace("~", String.Empty)
        value = value.Replace("`", String.Empty)
        value = value.Replace("!", String.Empty)
        value = value.Replace("@", String.Empty)
        value = value.Replace("#", String.Empty)
        value = value.Replace("$", String.Empty)
        value = value.Replace("^", String.Empty)
        value = value.Replace("*", String.Empty)
        value = value.Replace("(", String.Empty)
        value = value.Replace(")", String.Empty)
        value = value.Replace("[", String.Empty)
        value = value.Replace("]", String.Empty)
        value = value.Replace("{", String.Empty)
        value = value.Replace("}", String.Empty)
        value = value.Replace(",", String.Empty)
        value = value.Replace(".", String.Empty)
        value = value.Replace("。", String.Empty)
        value = value.Replace("，", String.Empty)
        value = value.Replace("、", String.Empty)
        value = value.Replace("\", String.Empty)
        value = value.Replace("/", String.Empty)
        value = value.Replace("-", String.Empty)
        value = value.Replace("+", String.Empty)
        value = value.Replace("=", String.Empty)
        value = value.Replace("|", String.Empty)
        value = value.Replace(":", String.Empty)
        value = value.Replace("‘", String.Empty)
        value = value.Replace("""", String.Empty)
        value = value.Replace(" ", String.Empty)
        Return value
    End Function

    ''' <summary>
    ''' Shared array of 18 slots, indices 0 to 17, filled by both serial generators. GeneraterSN
    ''' reads only slots 0 to 13, so slots 14 to 17 left over from GeneraterSNOfficeToPDF do not
    ''' affect its output.
    ''' </summary>
    Public Machno(17) As String	'生成硬件ID
    Public pcMemoryB As Long = 100
    Public Flag1 As Integer = 0
    ''' <summary>
    ''' Builds a 14-character machine code from the processor ID and the total physical memory, both
    ''' read through WMI, mixed with fixed letters. The result is written into Form2.TextBox6.
    ''' </summary>
    Public Sub GeneraterSN()
        Dim Machno1 As String = ""
        '声明一个机器序列号码
        Dim MachTP, pcMemoryK As String
        '声明临时变量 MachTP, pcMemoryK
        Dim val1 As Integer
        Dim mc As System.Management.ManagementObjectSearcher
        mc = New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_Processor")
        MachTP = ""
        ' If WMI returns several processors, the loop keeps the last one's ID.
        For Each mo As System.Management.ManagementObject In mc.Get
            MachTP = mo("ProcessorId")
        Next
        pcMemoryK = ""
        Dim MachNo2 As New System.Management.ManagementObjectSearcher("select * from Win32_ComputerSystem")
        '取得物理内存'
        For Each objCmputer As Object In MachNo2.Get
            pcMemoryK = objCmputer("TotalPhysicalMemory")
        Next
        '	'获取CPUID和内存容量	'
        Machno(1) = "o"
        Machno(4) = "E"					'E字母是固定的值	'
        ' In VB a Nothing string compares equal to "", so a missing ID also takes the fixed
        ' letters. A non-empty ID must have at least five characters, or Chars throws.
        If MachTP <> "" Then
            val1 = Len(MachTP)
            Machno(13) = MachTP.Chars(val1 - 1)
            Machno(3) = MachTP.Chars(val1 - 3)
            Machno(5) = MachTP.Chars(val1 - 5)
            Machno(10) = MachTP.Chars(val1 - 4)
        Else
            Machno(13) = "z"
            Machno(3) = "v"
            Machno(5) = "j"
            Machno(10) = "R"
        End If
        Machno(2) = "Z"					'可修改设置序列号生成方法		'
        Machno(6) = "A"					'可修改设置序列号生成方法		'
        Machno(9) = "W"					'可修改设置序列号生成方法		'
        ' The integer 8 is stored as the string "8".
        Machno(11) = 8					'可修改设置序列号生成方法		'
        ' The memory figure must have at least six digits, or Chars throws.
        If pcMemoryK <> "" Then
            val1 = Len(pcMemoryK)
            Machno(12) = pcMemoryK.Chars(val1 - 1)
            Machno(7) = pcMemoryK.Chars(val1 - 3)
            Machno(0) = pcMemoryK.Chars(val1 - 5)
            Machno(8) = pcMemoryK.Chars(val1 - 6)
        Else
            Machno(12) = "M"
            Machno(7) = "P"
            Machno(0) = "Q"
            Machno(8) = "9"
        End If
        '14位序列号'
        For val1 = 0 To 13
            ' Worked example with ProcessorId "ABCDEFGH" and memory "1234567890". Slot 13 is 'H',
            ' 3 is 'F', 5 is 'D' and 10 is 'E'. Slot 12 is '0', 7 is '8', 0 is '6' and 8 is '5'.
            ' With the fixed letters the result is "6oZFEDA85WE80H".
            Machno1 = Machno1 & Machno(val1)
        Next
        Form2.TextBox6.Text = Machno1
    End Sub

    ''' <summary>
    ''' Second variant of the generator, producing 18 characters into the same text box. It uses
    ''' more characters of the processor ID and turns the memory digits into computed digits.
    ''' </summary>
    Public Sub GeneraterSNOfficeToPDF()
        Dim Machno1 As String = ""
        '声明一个机器序列号码
        Dim MachTP, pcMemoryK As String
        '声明临时变量 MachTP, pcMemoryK
        Dim val1 As Integer
        Dim mc As System.Management.ManagementObjectSearcher
        mc = New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_Processor")
        MachTP = ""
        For Each mo As System.Management.ManagementObject In mc.Get
            MachTP = mo("ProcessorId")
        Next
        pcMemoryK = ""
        Dim MachNo2 As New System.Management.ManagementObjectSearcher("select * from Win32_ComputerSystem")
        '取得物理内存'
        For Each objCmputer As Object In MachNo2.Get
            pcMemoryK = objCmputer("TotalPhysicalMemory")
        Next

        ' Both strings must have at least eight characters here. For "ABCDEFGH", slot 1 is 'E', 4
        ' is 'H', 13 is 'G', 3 is 'C', 5 is 'B' and 10 is 'A'.
        If MachTP <> "" Then
            val1 = Len(MachTP)
            Machno(1) = MachTP.Chars(val1 - 4)
            Machno(4) = MachTP.Chars(val1 - 1)
            Machno(13) = MachTP.Chars(val1 - 2)
            Machno(3) = MachTP.Chars(val1 - 6)
            Machno(5) = MachTP.Chars(val1 - 7)
            Machno(10) = MachTP.Chars(val1 - 8)
        Else
            Machno(1) = "Q"
            Machno(4) = "V"
            Machno(13) = "V"
            Machno(3) = "C"
            Machno(5) = "Z"
            Machno(10) = "B"
        End If
        If pcMemoryK <> "" Then
            val1 = Len(pcMemoryK)
            ' Each slot is the product of three chosen memory digits, each increased by a
            ' constant, taken mod 10 so a single digit results. For "1234567890", slot 2 is
            ' (9+2)*(0+3)*(6+1) = 231, which gives 1.
            Machno(2) = ((Val(pcMemoryK.Chars(val1 - 2)) + 2) * (Val(pcMemoryK.Chars(val1 - 1)) + 3) * (Val(pcMemoryK.Chars(val1 - 5)) + 1)) Mod 10
            Machno(6) = ((Val(pcMemoryK.Chars(val1 - 3)) + 2) * (Val(pcMemoryK.Chars(val1 - 2)) + 3) * (Val(pcMemoryK.Chars(val1 - 6)) + 1)) Mod 10
            Machno(9) = ((Val(pcMemoryK.Chars(val1 - 4)) + 2) * (Val(pcMemoryK.Chars(val1 - 5)) + 3) * (Val(pcMemoryK.Chars(val1 - 1)) + 1)) Mod 10
            Machno(11) = ((Val(pcMemoryK.Chars(val1 - 5)) + 2) * (Val(pcMemoryK.Chars(val1 - 6)) + 3) * (Val(pcMemoryK.Chars(val1 - 3)) + 1)) Mod 10
            Machno(12) = ((Val(pcMemoryK.Chars(val1 - 6)) + 2) * (Val(pcMemoryK.Chars(val1 - 4)) + 3) * (Val(pcMemoryK.Chars(val1 - 7)) + 3)) Mod 10
            Machno(7) = ((Val(pcMemoryK.Chars(val1 - 7)) + 2) * (Val(pcMemoryK.Chars(val1 - 2)) + 3) * (Val(pcMemoryK.Chars(val1 - 4)) + 3)) Mod 10
            Machno(0) = ((Val(pcMemoryK.Chars(val1 - 8)) + 2) * (Val(pcMemoryK.Chars(val1 - 4)) + 3) * (Val(pcMemoryK.Chars(val1 - 5)) + 3)) Mod 10
            Machno(8) = ((Val(pcMemoryK.Chars(val1 - 5)) + 2) * (Val(pcMemoryK.Chars(val1 - 6)) + 3) * (Val(pcMemoryK.Chars(val1 - 2)) + 3)) Mod 10
        Else
            Machno(2) = "F"
            Machno(6) = "G"
            Machno(9) = "H"
            Machno(11) = "J"
            Machno(12) = "H"
            Machno(7) = "E"
            Machno(0) = "T"
            Machno(8) = "U"
        End If		'可修改设置序列号'
        ' Slots 14 to 17 are always the fixed letters "TPIC", whichever branch ran above.
        Machno(14) = "T"					'可修改设置序列号生成方法	'
        Machno(15) = "P"					'可修改设置序列号生成方法	'
        Machno(16) = "I"					'可修改设置序列号生成方法	'
        Machno(17) = "C"					'可修改设置序列号生成方法	'
        '18位序列号'
        For val1 = 0 To 17
            ' Joins slots 0 to 17, so the result always has 18 characters.
            Machno1 = Machno1 & Machno(val1)
        Next
        Form2.TextBox6.Text = Machno1
    End Sub

    '找到指定的数据 	'
    Public Function BytesLastIndexOf(ByVal buffer As Byte(), ByVal length As Integer, ByVal Search As String) As Integer
        ' Returns the start index of the last case-insensitive match of Search among the first
        ' length bytes, or -1. length must not exceed buffer.Length, or indexing throws.
        If buffer Is Nothing Then
            Return (-1)
        End If

        If buffer.Length <= 0 Then
            Return (-1)
        End If
        ' The search text is upper-cased and encoded with the system ANSI code page. Buffer bytes
        ' are upper-cased one at a time by ByteUpper, so only ASCII letters compare without regard
        ' to case.
        Dim SearchBytes As Byte() = System.Text.Encoding.Default.GetBytes(Search.ToUpper())
        ' A search longer than length makes the start value negative, so the loop never runs and
        ' the result is -1. An empty search matches at once and returns length.
        For i As Integer = length - SearchBytes.Length To 0 Step -1  '由length往前找
            Dim flag As Boolean = True '用于判断相等
            For x As Integer = 0 To SearchBytes.Length - 1 Step 1
                ' Example: buffer "abcABC" with length 6 and search "bc". The search becomes "BC",
                ' the scan starts at index 4, which matches "BC", and the function returns 4.
                If ByteUpper(buffer(i + x)) <> SearchBytes(x) Then
                    flag = False
                    Exit For
                End If
            Next
            '最终判断
            If flag = True Then
                '返回找到的位置
                Return (i)
            End If
        Next
        '没有找到
        Return (-1)
    End Function
    '//这个是小写转大写	'
    Public Function ByteUpper(ByVal byteValue As Byte) As Byte
        ' Bytes 'a' to 'z' (97 to 122) are shifted down by 32 to their upper-case letter. Every
        ' other byte is returned unchanged.
        Dim c As Char = Convert.ToChar(byteValue)
        If (c < "a" Or c > "z") Then
            Return byteValue
        Else
            Return Convert.ToByte(byteValue - 32)
        End If
    End Function

    '条型码程序'strCode39码'W宽'H高(0-50)	'
    Public Function CODE39(ByVal str As String, ByVal W As Integer, ByVal H As Integer) As String
        ' Maps each allowed character to a 12-character string of 0s and 1s. The 1s are drawn as
        ' black modules and the 0s as white ones.
        Dim pattern As New Hashtable
        pattern.Add("A"c, "110101001011")
        pattern.Add("B"c, "101101001011")
        pattern.Add("C"c, "110110100101")
        pattern.Add("D"c, "101011001011")
        pattern.Add("E"c, "110101100101")
        pattern.Add("F"c, "101101100101")
        pattern.Add("G"c, "101010011011")
        pattern.Add("H"c, "110101001101")
        pattern.Add("I"c, "101101001101")
        pattern.Add("J"c, "101011001101")
        pattern.Add("K"c, "110101010011")
        pattern.Add("L"c, "101101010011")
        pattern.Add("M"c, "110110101001")
        pattern.Add("N"c, "101011010011")
        pattern.Add("O"c, "110101101001")
        pattern.Add("P"c, "101101101001")
        pattern.Add("Q"c, "101010110011")
        pattern.Add("R"c, "110101011001")
        pattern.Add("S"c, "101101011001")
        pattern.Add("T"c, "101011011001")
        pattern.Add("U"c, "110010101011")
        pattern.Add("V"c, "100110101011")
        pattern.Add("W"c, "110011010101")
        pattern.Add("X"c, "100101101011")
        pattern.Add("Y"c, "110010110101")
        pattern.Add("Z"c, "100110110101")
        pattern.Add("0"c, "101001101101")
        pattern.Add("1"c, "110100101011")
        pattern.Add("2"c, "101100101011")
        pattern.Add("3"c, "110110010101")
        pattern.Add("4"c, "101001101011")
        pattern.Add("5"c, "110100110101")
        pattern.Add("6"c, "101100110101")
        pattern.Add("7"c, "101001011011")
        pattern.Add("8"c, "110100101101")
        pattern.Add("9"c, "101100101101")
        pattern.Add("+"c, "100101001001")
        pattern.Add("-"c, "100101011011")
        pattern.Add("*"c, "100101101101")
        pattern.Add("/"c, "100100101001")
        pattern.Add("%"c, "101001001001")
        pattern.Add("$"c, "100100100101")
        pattern.Add("."c, "110010101101")
        pattern.Add(" "c, "100110101101")
        ' Wraps the upper-cased text in '*' on both ends as start and stop characters.
        str = "*" & str.ToUpper() & "*"
        Dim strCode As String = ""
        Try
            For Each c As Char In str
                ' A character missing from the table returns Nothing, and ToString on Nothing
                ' throws. The Catch then returns the error text instead of HTML. Each pattern is
                ' followed by one '0' as a gap, so every character takes 13 modules.
                strCode += pattern(c).ToString()
                strCode += "0"
            Next
        Catch
            Return "错误:不能存在中文或不予许的字符"
        End Try
        Dim strHTML As String = ""
        For Each c As Char In strCode
            ' Every module becomes a W by H pixel floated div, white for '0' and black otherwise.
            Dim color As String = If(c = "0"c, "#FFFFFF", "#000000")
            strHTML += "<div style=""width:" & CStr(W) & "px;height:" & CStr(H) & "px;float:left;background:" & color & ";""></div>"
        Next
        strHTML += "<div style=""clear:both""></div>"
        ' Each caption div is W*(12+1) pixels wide, so it sits under its own 13 modules. For "A"
        ' with W=2 there are 39 modules making 78 px, and three captions "*", "A", "*" of 26 px
        ' each.
        Dim barWidth As Integer = pattern("*"c).ToString().Length
        For Each c As Char In str
            strHTML += "<div style=""width:" & CStr(W * (barWidth + 1)) & "px;float:left;color:#000000;text-align:center;"">" & c & "</div>"
        Next
        ' The font size grows with the module width, at 10 px per pixel of W.
        Return "<div style=""background:#FFFFFF;padding:5px;font-size:" & CStr(W * 10) & "px;font-family:'楷体';"">" & strHTML & "</div>"
    End Function

    ' DES 加密
    Public Function EncryptDes(SourceStr As String, Optional myKey As String = "", Optional myIV As String = "") As String
        ' DES needs an 8-byte key and IV. The UTF-8 bytes of myKey and myIV must be exactly 8
        ' long, or assigning Key or IV throws.
        If String.IsNullOrEmpty(myKey) Then
            myKey = "YOUR_KEY"
        End If
        If String.IsNullOrEmpty(myIV) Then
            myIV = "YOUR_IV_"
        End If
        Dim mobjDES = New System.Security.Cryptography.DESCryptoServiceProvider()
        Dim mobjInputByteArray = System.Text.Encoding.Default.GetBytes(SourceStr)
        mobjDES.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
        mobjDES.IV = System.Text.Encoding.UTF8.GetBytes(myIV)    '通过key和IV加密'
        Dim mobjStream As New System.IO.MemoryStream()
        Dim objCrypto As New System.Security.Cryptography.CryptoStream(mobjStream, mobjDES.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
        Dim objWriter As New System.IO.StreamWriter(objCrypto)
        ' StreamWriter encodes the text as UTF-8 by default, and DecryptDes reads it back with
        ' StreamReader, so the round trip keeps non-ASCII text.
        objWriter.Write(SourceStr)
        objWriter.Flush()
        ' Flush only moves the characters into the CryptoStream. FlushFinalBlock pads and writes
        ' the last block, and without it the ciphertext would be cut short.
        objCrypto.FlushFinalBlock()
        mobjStream.Flush()
        ' GetBuffer can return an array larger than the data written, so only Length bytes are
        ' encoded.
        Return Convert.ToBase64String(mobjStream.GetBuffer(), 0, CInt(mobjStream.Length))
    End Function

    ' DES 解密
    Public Function DecryptDes(SourceStr As String, Optional myKey As String = "", Optional myIV As String = "") As String
        ' Nothing or an empty string is returned unchanged, without any decryption.
        If String.IsNullOrEmpty(SourceStr) Then
            Return SourceStr
        End If
        If String.IsNullOrEmpty(myKey) Then
            myKey = "YOUR_KEY"
        End If
        If String.IsNullOrEmpty(myIV) Then
            myIV = "YOUR_IV_"
        End If
        Dim mobjDES As New System.Security.Cryptography.DESCryptoServiceProvider()
        mobjDES.Key = System.Text.Encoding.UTF8.GetBytes(myKey)
        mobjDES.IV = System.Text.Encoding.UTF8.GetBytes(myIV)

        ' Invalid Base64 throws a FormatException. A key or IV different from the ones used to
        ' encrypt usually fails with a padding error when the stream is read.
        Dim mobjInputByteArray As Byte() = Convert.FromBase64String(SourceStr)
        Dim sOut As String
        Dim objStream As New System.IO.MemoryStream(mobjInputByteArray)
        Dim objCrypto As New System.Security.Cryptography.CryptoStream(objStream, mobjDES.CreateDecryptor, System.Security.Cryptography.CryptoStreamMode.Read)
        Dim objReader As New System.IO.StreamReader(objCrypto)
        sOut = objReader.ReadToEnd()
        Return sOut
    End Function

    ' AES加密
    ' <param name="sText">待加密的字符串</param>
    ' <param name="sKey">密钥</param>
    ' <param name="sIV">初始化向量</param>
    ' <returns>加密后的字符串</returns>
    Public Function AESEncrypt(ByVal sText As String, ByVal sKey As String, ByVal sIV As String) As String
        ' An empty string is rejected like Nothing, with ArgumentNullException.
        If sText Is Nothing OrElse sText.Length <= 0 Then
            Throw New ArgumentNullException("sText")
        End If
        If sKey Is Nothing OrElse sKey.Length <= 0 Then
            Throw New ArgumentNullException("sKey")
        End If
        If sIV Is Nothing OrElse sIV.Length <= 0 Then
            Throw New ArgumentNullException("sIV")
        End If
        Dim encrypted As Byte()
        Using aes As New RijndaelManaged()
            Using md5 As New MD5CryptoServiceProvider()
                ' MD5 of each text gives 16 bytes. That makes a 128-bit key and an IV matching
                ' Rijndael's default 128-bit block, so key and IV text of any length works.
                aes.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sKey))
                aes.IV = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sIV))
            End Using

            Dim encryptor As ICryptoTransform = aes.CreateEncryptor(aes.Key, aes.IV)

            Using msEncrypt As New IO.MemoryStream()

                Using csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)

                    Using swEncrypt As New StreamWriter(csEncrypt)
                        swEncrypt.Write(sText)
                    End Using

                    ' The bytes are read only after the StreamWriter is disposed. Disposing it
                    ' closes the CryptoStream, which writes the final padded block, and ToArray
                    ' still works on the closed MemoryStream.
                    encrypted = msEncrypt.ToArray()
                End Using
            End Using
        End Using
        Return Convert.ToBase64String(encrypted)
    End Function

    ' AES解密
    ' <param name="sWord">待解密字符串</param>
    ' <param name="sKey">密钥</param>
    ' <param name="sIV">初始化向量</param>
    ' <returns>解密后的字符串</returns>
    Public Function AESDecrypt(ByVal sWord As String, ByVal sKey As String, ByVal sIV As String) As String
        If sWord Is Nothing OrElse sWord.Length <= 0 Then
            Throw New ArgumentNullException("sWord")
        End If
        If sKey Is Nothing OrElse sKey.Length <= 0 Then
            Throw New ArgumentNullException("sKey")
        End If
        If sIV Is Nothing OrElse sIV.Length <= 0 Then
            Throw New ArgumentNullException("sIV")
        End If

        Dim plaintext As String = Nothing

        Using aes As New RijndaelManaged()
            Using md5 As New MD5CryptoServiceProvider()
                aes.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sKey))
                aes.IV = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sIV))
            End Using

            Dim decryptor As ICryptoTransform = aes.CreateDecryptor(aes.Key, aes.IV)

            ' Key and IV are derived exactly as in AESEncrypt, so AESDecrypt(AESEncrypt(t, k, v),
            ' k, v) returns t. Invalid Base64 throws a FormatException.
            Using msDecrypt As New IO.MemoryStream(Convert.FromBase64String(sWord))

                Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)

                    Using srDecrypt As New StreamReader(csDecrypt)
                        plaintext = srDecrypt.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
        ' plaintext is Nothing only if reading failed, and a failure throws first, so a normal
        ' return always holds the decrypted text.
        Return plaintext
    End Function
End Module
