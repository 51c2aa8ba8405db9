''' <summary>
''' Drives Form1 through its default instance, as the program shows it. The tests click buttons with
''' PerformClick and check captions, colours and drill text. Items turns one click into the ten
''' drill items and checks their count, so each drill test only gives the pattern an item must
''' match. All tests share that one form and the ini file beside the test binaries. That is why the
''' ini test rebuilds the form and restores the file, and why the assembly runs its tests one at a
''' time.
''' </summary>
Public Class FormTests
    ' Form1 as the program shows it: the default instance, loaded.
    Private Shared Function Shown() As Form1
        ' Show raises Load the first time, so a fresh default instance has its ini settings and
        ' machine code applied before any assertion.
        Dim form = VeldeRo.My.MyProject.Forms.Form1
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' The form is fetched again through Shown, so this works whichever test created it; exactly
    ''' ten parts also shows that no item contains the InervalT separator.
    ''' </summary>
    Private Shared Function Items(ByVal button As Windows.Forms.Button) As String()
        button.PerformClick()
        Dim result = Split(Shown().TextBox1.Text, InervalT)
        Assert.Equal(10, result.Length)
        Return result
    End Function

    <Fact>
    Sub SettingButtonLangInBothLanguages()
        Dim form = Shown()
        SettingButtonLang(1)
        Assert.Equal("Decimal  &1", form.Button9.Text)
        Assert.Equal("Longth", form.Label8.Text)
        SettingButtonLang(0)
        Assert.Equal("生成随机数    &1", form.Button9.Text)
        Assert.Equal("位数", form.Label8.Text)
        ' Switching language leaves this caption, which only the constructor sets, unchanged.
        Assert.Equal("ty/teen", form.Button34.Text)
    End Sub

    <Fact>
    Sub SettingButtonColours()
        Dim form = Shown()
        SettingButtonColor(Color.Pink)
        SettingShowButtonColor(Color.Gold)
        Assert.Equal(Color.Pink, form.Button1.BackColor)
        Assert.Equal(Color.Pink, form.Button51.BackColor)
        Assert.Equal(Color.Gold, form.Button23.BackColor)
        Assert.Equal(Color.Gold, form.Button32.BackColor)
    End Sub

    <Fact>
    Sub LoadAppliesTheIniSettings()
        Dim ini = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VeldeRo.ini")
        Dim saved = File.ReadAllText(ini)
        ' Clearing the default instance makes the next Shown build a new form, so Load reads the
        ' rewritten ini.
        VeldeRo.My.MyProject.Forms.Form1 = Nothing
        WriteOneString("Setting", "Lang", "1", ini)
        WriteOneString("Setting", "ShowButtonColor", "Gold", ini)
        Try
            Dim form = Shown()
            Assert.Equal("Read  &A", form.Button21.Text)
            ' ButtonColor is left as saved, so the expected colour is read from the file rather
            ' than fixed.
            Assert.Equal(Color.FromName(ReadOneString("Setting", "ButtonColor", ini)), form.Button9.BackColor)
            Assert.Equal(Color.Gold, form.Button23.BackColor)
        Finally
            ' Restoring the file and dropping this form keeps the Lang = 1 captions out of later
            ' tests.
            File.WriteAllText(ini, saved)
            VeldeRo.My.MyProject.Forms.Form1 = Nothing
        End Try
    End Sub

    <Fact>
    Sub GeneraterSNFillsTheMachineCode()
        GeneraterSN()
        ' Module1's fixed characters, between the processor's hex digits and the memory size's digits.
        Assert.Matches("^\doZ[0-9A-F]E[0-9A-F]A\d\dW[0-9A-F]8\d[0-9A-F]$", Shown().TextBox6.Text)
    End Sub

    <Fact>
    Sub DecimalDrill()
        Dim form = Shown()
        ' Four digits with two decimals must give items such as 5307.81.
        form.NumericUpDown1.Value = 4
        form.NumericUpDown2.Value = 2
        Assert.All(Items(form.Button9), Sub(x) Assert.Matches("^[1-9]\d{3}\.\d{2}$", x))
    End Sub

    <Fact>
    Sub DateDrill()
        Dim form = Shown()
        form.NumericUpDown3.Value = 2019
        form.NumericUpDown4.Value = 2020
        Assert.All(Items(form.Button5), Sub(x) Assert.InRange(Date.ParseExact(x, "MMMM d, yyyy", Globalization.CultureInfo.InvariantCulture).Year, 2019, 2020))
    End Sub

    <Fact>
    Sub TimeDrill()
        Dim form = Shown()
        form.NumericUpDown5.Value = 15
        Assert.All(Items(form.Button6), Sub(x) Assert.Matches("^(1?\d|2[0-3]):(00|15|30|45)$", x))
    End Sub

    <Fact>
    Sub WordDrill()
        Dim form = Shown()
        form.NumericUpDown6.Value = 6
        form.RadioButton2.Checked = True
        Assert.All(Items(form.Button7), Sub(x) Assert.Matches("^\d{6}$", x))
        form.RadioButton3.Checked = True
        Assert.All(Items(form.Button7), Sub(x) Assert.Matches("^[A-Z]{6}$", x))
        form.RadioButton1.Checked = True
        Assert.All(Items(form.Button7), Sub(x) Assert.Matches("^[0-9A-Z]{6}$", x))
    End Sub

    <Fact>
    Sub PhoneDrill()
        Assert.All(Items(Shown().Button8), Sub(x) Assert.Matches("^1[3-9]\d{9}$", x))
    End Sub

    <Fact>
    Sub CalculationDrill()
        For Each x In Items(Shown().Button41)
            Dim part = Split(x)
            ' Each item splits on spaces into operand, operator, operand, equals sign and result,
            ' hence indexes 0, 2 and 4.
            Dim a = CInt(part(0)), b = CInt(part(2)), c = CInt(part(4))
            Assert.InRange(a, 0, 99)
            Assert.InRange(b, 0, 99)
            ' 9801 is 99 × 99, the largest possible product.
            Assert.InRange(c, 0, 9801)
            ' For division the expected value is c itself, so the next line checks that a = b × c
            ' instead.
            Assert.Equal(If(part(1) = "+", a + b, If(part(1) = "-", a - b, If(part(1) = "×", a * b, c))), c)
            If part(1) = "÷" Then Assert.Equal(a, b * c)
        Next
    End Sub

    <Fact>
    Sub TyTeenDrill()
        Assert.All(Items(Shown().Button34), Sub(x) Assert.Contains(x, Split("13 14 15 16 17 18 19 30 40 50 60 70 80 90")))
    End Sub

    <Fact>
    Sub ReadingReachesVox()
        Dim form = Shown()
        ' The output is redirected because Vox's Speak, Pause and Resume each write one line to
        ' standard output.
        Dim saved = Console.Out, out As New StringWriter
        Console.SetOut(out)
        form.TextBox1.Text = "12. 34"
        form.TrackBar1.Value = -4
        form.Button21.PerformClick()
        form.Button3.PerformClick()
        form.Button4.PerformClick()
        form.Button11.PerformClick()
        Console.SetOut(saved)
        ' Rate -4 appears on the purge line too, because Rate keeps the value set when reading
        ' started; Take(4) drops the empty piece after the last line break.
        Assert.Equal({"Speak (SVSFlagsAsync, rate -4): 12. 34", "Pause", "Resume", "Speak (SVSFPurgeBeforeSpeak, rate -4): "}, Split(out.ToString(), vbLf).Take(4))
    End Sub
End Class
