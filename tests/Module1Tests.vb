' One test a job of Module1, through the Form2 that the program itself creates (My.Forms).
Public Class Module1Tests
    ''' <summary>
    ''' Every test reads the form through this property, so each one sees the same Form2 instance
    ''' that Module1's routines fill.
    ''' </summary>
    Private ReadOnly Property Form2 As Form2
        Get
            ' My.Forms creates Form2 on first use and then hands back that same instance until it
            ' is disposed.
            Return Global.FileToImage.My.MyProject.Forms.Form2
        End Get
    End Property

    ''' <summary>
    ''' Returns the named property of the first object the query yields, as a string; a class the
    ''' searcher does not answer yields no objects, and indexing (0) then throws.
    ''' </summary>
    Private Shared Function Wmi(ByVal className As String, ByVal propertyName As String) As String
        Return CStr(New System.Management.ManagementObjectSearcher("SELECT * FROM " & className).Get()(0)(propertyName))
    End Function

    <Fact>
    Public Sub PathHelpersSplitAWindowsPath()
        ' PathGet keeps everything through the last backslash, StrTrimX keeps what follows it, and
        ' StrTrim also drops the extension and trailing digits: "report001.jpg" gives "report".
        Assert.Equal("C:\docs\2026\", PathGet("C:\docs\2026\report.docx"))
        Assert.Equal("report.docx", StrTrimX("C:\docs\2026\report.docx"))
        Assert.Equal("report", StrTrim("C:\docs\2026\report001.jpg"))
    End Sub

    <Fact>
    Public Sub GetAllFilesListsMatchingFilesOfTheTree()
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "sub"))
        ' Only a.docx and sub/b.docx should be listed: the "~$" file is excluded despite its
        ' extension, and c.txt has the wrong one.
        For Each name As String In {"a.docx", "~$a.docx", "c.txt", "sub/b.docx"}
            IO.File.WriteAllText(IO.Path.Combine(root, name), "")
        Next
        Dim locked As String = IO.Directory.CreateDirectory(IO.Path.Combine(root, "locked")).FullName
        ' With mode 000 the folder cannot be read, and the test expects GetAllFiles to pass over
        ' it rather than fail.
        Process.Start("chmod", "000 " & locked).WaitForExit() ' a folder the user may not open is skipped
        ' The form is shared by all tests, so earlier runs may have left entries here.
        Form2.ListBox5.Items.Clear()
        Try
            ' Two files are listed but the return is 1, so it is not a count of the whole tree; a
            ' root that does not exist returns 0.
            Assert.Equal(1L, GetAllFiles(root, ".docx"))
            Assert.Equal(0L, GetAllFiles(IO.Path.Combine(root, "none"), ".docx"))
            ' Sorted because the enumeration order of files is not fixed.
            Assert.Equal({IO.Path.Combine(root, "a.docx"), IO.Path.Combine(root, "sub", "b.docx")}, Form2.ListBox5.Items.Cast(Of String)().OrderBy(Function(s) s))
        Finally
            ' Permissions are restored first, or the recursive Delete could not open the folder.
            Process.Start("chmod", "700 " & locked).WaitForExit()
            IO.Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub FilterDropsListedCharactersOnly()
        ' Punctuation, spaces, quotes and full-width marks vanish, and "(%20)" disappears whole
        ' while the digit in T1 stays; Nothing gives "".
        Assert.Equal("selectnameFromT1文件", Filter("select name;--From 'T1'(%20)，文件。"))
        Assert.Equal("", Filter(Nothing))
    End Sub

    <Fact>
    Public Sub BytesLastIndexOfFindsLastMatchIgnoringCase()
        Dim buffer As Byte() = Text.Encoding.Default.GetBytes("xx%%EOF abc %%eof yy")
        ' "%%EOF" occurs at 2 and "%%eof" at 12; the result 12 shows the search runs from the end
        ' and ignores case.
        Assert.Equal(12, BytesLastIndexOf(buffer, buffer.Length, "%%EOF"))
        Assert.Equal(-1, BytesLastIndexOf(buffer, buffer.Length, "startxref"))
        Assert.Equal(-1, BytesLastIndexOf(Nothing, 0, "%%EOF"))
    End Sub

    <Fact>
    Public Sub Code39DrawsBarsFromItsTable()
        Dim html As String = CODE39("a1", 2, 30)
        ' Each 30px-high bar becomes 1 if black and 0 otherwise, giving one bit per module.
        Dim bars As String = String.Concat(Text.RegularExpressions.Regex.Matches(html, "height:30px;float:left;background:(#\w+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) If(m.Groups(1).Value = "#000000", "1", "0")))
        ' Four 13-module groups: the start mark, A, 1 and the stop mark, which Code 39 makes
        ' identical; lowercase input is drawn as uppercase.
        Assert.Equal("1001011011010" & "1101010010110" & "1101001010110" & "1001011011010", bars)
        Assert.Contains(">A</div>", html)
        ' Non-ASCII input returns this error text instead of HTML.
        Assert.Equal("错误:不能存在中文或不予许的字符", CODE39("文件", 2, 30))
    End Sub

    <Fact>
    Public Sub DesRoundTripsWithDefaultAndGivenKeys()
        Dim text As String = "C:\docs\报告.docx"
        Assert.Equal(text, DecryptDes(EncryptDes(text)))
        ' An explicit 8-character key and IV round-trip too, and yield a different ciphertext from
        ' the default pair.
        Assert.Equal(text, DecryptDes(EncryptDes(text, "k3y-2026", "iv-2026!"), "k3y-2026", "iv-2026!"))
        Assert.NotEqual(EncryptDes(text), EncryptDes(text, "k3y-2026", "iv-2026!"))
        Assert.Equal("", DecryptDes(""))
    End Sub

    <Fact>
    Public Sub AesRoundTripsAndRefusesEmptyText()
        Assert.Equal("机器码 ZoE", AESDecrypt(AESEncrypt("机器码 ZoE", "key", "iv"), "key", "iv"))
        ' Empty plain text throws ArgumentNullException instead of returning an empty result.
        Assert.Throws(Of ArgumentNullException)(Function() AESEncrypt("", "key", "iv"))
    End Sub

    <Fact>
    Public Sub IniStringsReadBackAsWritten()
        Dim ini As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".ini")
        Try
            WriteOneString("Path", "Last", "/tmp/docs", ini)
            WriteOneString("Path", "Out", "/tmp/out", ini)
            WriteOneString("Form", "Format", ".docx", ini)
            ' Section and key are matched without regard to case, so this overwrites the value
            ' written to Path/Last.
            WriteOneString("path", "LAST", "/tmp/new docs", ini)
            Assert.Equal("/tmp/new docs", ReadOneString("Path", "Last", ini))
            Assert.Equal("/tmp/out", ReadOneString("Path", "Out", ini))
            Assert.Equal(".docx", ReadOneString("Form", "Format", ini))
            ' A key absent from its section reads back as "".
            Assert.Equal("", ReadOneString("Form", "Last", ini))
        Finally
            IO.File.Delete(ini)
        End Try
    End Sub

    <Fact>
    Public Sub GeneraterSNPutsMachineCodeInForm2()
        ' The searcher gives the processor id and the memory size in bytes, from which the
        ' expected code is built.
        Dim id As String = Wmi("Win32_Processor", "ProcessorId"), mem As String = Wmi("Win32_ComputerSystem", "TotalPhysicalMemory")
        Dim i As Integer = id.Length, m As Integer = mem.Length
        GeneraterSN()
        Assert.Equal(mem(m - 5) & "oZ" & id(i - 3) & "E" & id(i - 5) & "A" & mem(m - 3) & mem(m - 6) & "W" & id(i - 4) & "8" & mem(m - 1) & id(i - 1), Form2.TextBox6.Text)
    End Sub

    <Fact>
    Public Sub GeneraterSNOfficeToPDFPutsMachineCodeInForm2()
        Dim id As String = Wmi("Win32_Processor", "ProcessorId"), mem As String = Wmi("Win32_ComputerSystem", "TotalPhysicalMemory")
        Dim i As Integer = id.Length
        ' d(k) is the kth digit from the end of the memory size.
        Dim d = Function(k As Integer) CInt(Val(mem(mem.Length - k)))
        GeneraterSNOfficeToPDF()
        ' With a memory size of 8589934592, the first character is (8+2)*(4+3)*(3+3) Mod 10 = 420
        ' Mod 10 = 0.
        Dim expected As String = CStr((d(8) + 2) * (d(4) + 3) * (d(5) + 3) Mod 10) & id(i - 4) & CStr((d(2) + 2) * (d(1) + 3) * (d(5) + 1) Mod 10) &
            id(i - 6) & id(i - 1) & id(i - 7) & CStr((d(3) + 2) * (d(2) + 3) * (d(6) + 1) Mod 10) & CStr((d(7) + 2) * (d(2) + 3) * (d(4) + 3) Mod 10) &
            CStr((d(5) + 2) * (d(6) + 3) * (d(2) + 3) Mod 10) & CStr((d(4) + 2) * (d(5) + 3) * (d(1) + 1) Mod 10) & id(i - 8) &
            CStr((d(5) + 2) * (d(6) + 3) * (d(3) + 1) Mod 10) & CStr((d(6) + 2) * (d(4) + 3) * (d(7) + 3) Mod 10) & id(i - 2) & "TPIC"
        Assert.Equal(expected, Form2.TextBox6.Text)
    End Sub
End Class
