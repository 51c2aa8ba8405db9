<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Exercises the module's ini, DES, number-spelling, character and network-time helpers directly.
''' </summary>
Public Class ModuleTests
    <Fact>
    Sub IniWriteThenRead()
        Dim ini = Path.GetTempFileName()
        WriteOneString("Setting", "Lang", "1", ini)
        WriteOneString("Other", "Lang", "2", ini)
        ' Writing the same key again replaces its value, and a key under another section is kept
        ' apart.
        WriteOneString("Setting", "Lang", "0", ini)
        Assert.Equal("0", ReadOneString("Setting", "Lang", ini))
        Assert.Equal("2", ReadOneString("Other", "Lang", ini))
        ' A missing key and a missing file both read back as an empty string.
        Assert.Equal("", ReadOneString("Setting", "Missing", ini))
        Assert.Equal("", ReadOneString("Setting", "Lang", ini & ".missing"))
    End Sub

    <Fact>
    Sub DesRoundTrip()
        Assert.Equal("VeldeRo 听力", DecryptDes(EncryptDes("VeldeRo 听力")))
        ' An explicit key and IV must give ciphertext unlike the default one and decrypt only with
        ' the same pair.
        Dim sealed = EncryptDes("drill", "Key12345", "Ivy12345")
        Assert.NotEqual(EncryptDes("drill"), sealed)
        Assert.Equal("drill", DecryptDes(sealed, "Key12345", "Ivy12345"))
        Assert.Equal("", DecryptDes(""))
    End Sub

    <Fact>
    Sub NumtoEnSpellsNumbers()
        Assert.Equal("Fifteen", NumtoEn("15"))
        Assert.Equal("One Hundred", NumtoEn("100"))
        Assert.Equal("One Thousand", NumtoEn("1000"))
        ' "And" is placed before the tens after hundreds, and a decimal part is read as cents.
        Assert.Equal("One Thousand Two Hundred And Thirty Four", NumtoEn("1234"))
        Assert.Equal("Twelve And Thirty Four Cents", NumtoEn("12.34"))
    End Sub

    <Fact>
    Sub GenerateNoOrLetterGivesDigitOrCapital()
        Assert.Matches("^[0-9A-Z]$", GenerateNoOrLetter())
    End Sub

    <Fact>
    Sub GetnettimeGivesServerTimeInChina()
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        ' Port 0 lets the system pick a free port, which is read back here.
        Dim port = CType(server.LocalEndpoint, Net.IPEndPoint).Port
        Threading.Tasks.Task.Run(Sub()
                                     Using client = server.AcceptTcpClient(), stream = client.GetStream()
                                         stream.Read(New Byte(4095) {}, 0, 4096)
                                         Dim answer = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Date: Tue, 15 Dec 2026 12:00:00 GMT" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
                                         stream.Write(answer, 0, answer.Length)
                                     End Using
                                 End Sub)
        ' The proxy sends Getnettime's web request to the local listener, which answers with only
        ' a Date header.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
        ' The header's 12:00 GMT is expected back eight hours later, at 20:00.
        Assert.Equal(#2026-12-15 20:00:00#, Getnettime())
        server.Stop()
        ' Once the listener stops the request fails, and Getnettime is expected to return a fixed
        ' constant.
        Assert.Equal(#1970-01-01 01:01:01#, Getnettime())
    End Sub
End Class
