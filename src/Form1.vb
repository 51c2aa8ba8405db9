''' <summary>
''' A listening-drill window: each drill button fills TextBox1 with ten random items of one kind,
''' and the reading buttons pass that text to Vox to speak, pause, resume or stop. The constructor
''' creates and positions every control through Place. Load then applies the language and colours
''' from VeldeRo.ini and has GeneraterSN fill TextBox6. All drills go through Drill, whose generator
''' lambdas read the form's controls at click time and share one Random.
''' </summary>
Public Class Form1
    Inherits Form

    Friend WithEvents Button3, Button4, Button5, Button6, Button7, Button8, Button9, Button11, Button21, Button34, Button41 As New Button
    ''' <summary>
    ''' These buttons have no handlers here; the constructor lays them out in the right-hand column,
    ''' and the tests check that the colour settings recolour them.
    ''' </summary>
    Friend Button1, Button10, Button14, Button17, Button18, Button20, Button23, Button24, Button25, Button26, Button27, Button28, Button29, Button30, Button31, Button32, Button46, Button47, Button48, Button49, Button50, Button51 As New Button
    Friend Label1, Label2, Label3, Label5, Label7, Label8, Label9, Label10, Label21, Label22 As New Label
    Friend RadioButton1 As New RadioButton With {.Checked = True, .AutoSize = True}
    Friend RadioButton2, RadioButton3 As New RadioButton
    ''' <summary>
    ''' Total digit count of the decimal drill, counting its nonzero first digit; NumericUpDown2 is
    ''' the number of decimal places, and 0 drops the point.
    ''' </summary>
    Friend NumericUpDown1 As New NumericUpDown With {.Minimum = 1, .Maximum = 9, .Value = 3}
    Friend NumericUpDown2 As New NumericUpDown With {.Minimum = 0, .Maximum = 4, .Value = 1}
    Friend NumericUpDown3 As New NumericUpDown With {.Minimum = 1900, .Maximum = 2100, .Value = 1990}
    Friend NumericUpDown4 As New NumericUpDown With {.Minimum = 1900, .Maximum = 2100, .Value = 2030}
    Friend NumericUpDown5 As New NumericUpDown With {.Minimum = 1, .Maximum = 30, .Value = 5}
    Friend NumericUpDown6 As New NumericUpDown With {.Minimum = 1, .Maximum = 10, .Value = 4}
    Friend TrackBar1 As New TrackBar With {.Minimum = -10, .Maximum = 10}
    Friend TextBox1 As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend TextBox6 As New TextBox With {.ReadOnly = True}
    Private ReadOnly random As New Random

    ''' <summary>
    ''' Each Place call lays out one row at the given y; the drill text box and the read-only code
    ''' box are positioned by hand.
    ''' </summary>
    Public Sub New()
        Text = "VeldeRo"
        Button34.Text = "ty/teen"
        ClientSize = New Size(720, 480)
        Place(10, Button9, Label3, Label1, NumericUpDown1, Label2, NumericUpDown2)
        Place(40, Button5, Label5, NumericUpDown3, NumericUpDown4)
        Place(70, Button6, Label21, NumericUpDown5)
        Place(100, Button7, Label8, NumericUpDown6, RadioButton2, Label22, RadioButton3, Label7, RadioButton1)
        Place(130, Button8)
        Place(160, Button41)
        Place(190, Button34)
        Place(230, Button21, Button3, Button4, Button11)
        Place(270, Label9, TrackBar1, Label10)
        TextBox1.SetBounds(10, 320, 500, 150)
        TextBox6.SetBounds(530, 10, 175, 20)
        Controls.AddRange({TextBox1, TextBox6})
        ' The handler-less buttons fill a two-column grid at the top right; numbers holds each
        ' one's caption digits at the same index, so the two arrays must stay aligned.
        Dim idle = {Button1, Button10, Button14, Button17, Button18, Button20, Button46, Button47, Button48, Button49, Button50, Button51,
                    Button23, Button24, Button25, Button26, Button27, Button28, Button29, Button30, Button31, Button32}
        Dim numbers = {1, 10, 14, 17, 18, 20, 46, 47, 48, 49, 50, 51, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32}
        For i = 0 To idle.Length - 1
            idle(i).Text = "Button" & numbers(i)
            ' Even i goes to x 530 and odd i to 620, and each pair moves 30 down: i = 5 lands at
            ' 620, 105.
            idle(i).SetBounds(530 + (i Mod 2) * 90, 45 + (i \ 2) * 30, 85, 25)
            Controls.Add(idle(i))
        Next
    End Sub

    ' Lays a row of controls out from the left, each as wide as its kind needs.
    Private Sub Place(ByVal y As Integer, ByVal ParamArray row() As Control)
        Dim x = 10
        For Each c In row
            ' Only Location and Width are specified, so the 0 height is ignored and each control
            ' keeps its own height.
            c.SetBounds(x, y, If(TypeOf c Is Button, 120, If(TypeOf c Is TrackBar, 300, If(TypeOf c Is RadioButton, 20, If(TypeOf c Is Label, 45, 60)))), 0, BoundsSpecified.Location Or BoundsSpecified.Width)
            ' The next control starts 5 pixels past this one's right edge: a 120-wide button at x
            ' 10 puts the next one at 135.
            x += c.Width + 5
            Controls.Add(c)
        Next
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ini As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VeldeRo.ini")
        ' Language and both button colours are applied before GeneraterSN fills TextBox6, the box
        ' the tests read the machine code from.
        SettingButtonLang(Val(ReadOneString("Setting", "Lang", ini)))
        SettingButtonColor(Color.FromName(ReadOneString("Setting", "ButtonColor", ini)))
        SettingShowButtonColor(Color.FromName(ReadOneString("Setting", "ShowButtonColor", ini)))
        GeneraterSN()
    End Sub

    ' Fills TextBox1 with ten items of a drill, joined by InervalT.
    Private Sub Drill(ByVal item As Func(Of String))
        ' The generator runs once per slot, so the ten items are drawn independently, each from
        ' the control values at the moment of the click.
        Dim items(9) As String
        For i = 0 To 9
            items(i) = item()
        Next
        TextBox1.Text = Join(items, InervalT)
    End Sub

    ''' <summary>
    ''' Each digit is drawn from 0 to 9, so leading zeros can occur, and a count of 0 gives an empty
    ''' string.
    ''' </summary>
    Private Function Digits(ByVal count As Integer) As String
        Dim s As String = ""
        For i = 1 To count
            s &= random.Next(10)
        Next
        Return s
    End Function

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        ' A first digit from 1 to 9 keeps the integer part at exactly NumericUpDown1 digits: with
        ' 4 and 2, an item looks like 5307.81.
        Drill(Function() random.Next(1, 10) & Digits(NumericUpDown1.Value - 1) & If(NumericUpDown2.Value > 0, "." & Digits(NumericUpDown2.Value), ""))
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        Drill(Function()
                  Dim year = random.Next(Math.Min(NumericUpDown3.Value, NumericUpDown4.Value), Math.Max(NumericUpDown3.Value, NumericUpDown4.Value) + 1)
                  ' Random.Next's upper bound is exclusive, so leap years use 366 to let the last
                  ' day come up; invariant culture keeps English month names on any locale.
                  Return New Date(year, 1, 1).AddDays(random.Next(If(Date.IsLeapYear(year), 366, 365))).ToString("MMMM d, yyyy", CultureInfo.InvariantCulture)
              End Function)
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' Minutes are a random multiple of the step, no greater than 59: a step of 15 gives 59 \
        ' 15 = 3, so Next(4) times 15 yields 00, 15, 30 or 45, and a step of 7 reaches 56.
        Drill(Function() String.Format("{0}:{1:00}", random.Next(24), random.Next(59 \ NumericUpDown5.Value + 1) * NumericUpDown5.Value))
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        Drill(Function()
                  Dim s As String = ""
                  For i = 1 To NumericUpDown6.Value
                      ' RadioButton2 gives digits and RadioButton3 capitals (codes 65 to 90, since
                      ' 91 is excluded); the default, RadioButton1, uses GenerateNoOrLetter, which
                      ' the tests show yields a digit or a capital.
                      s &= If(RadioButton2.Checked, Digits(1), If(RadioButton3.Checked, ChrW(random.Next(65, 91)), GenerateNoOrLetter()))
                  Next
                  Return s
              End Function)
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        Drill(Function() "1" & random.Next(3, 10) & Digits(9))
    End Sub

    Private Sub Button41_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button41.Click
        Drill(Function()
                  Dim a = random.Next(100), b = random.Next(100)
                  Select Case random.Next(4)
                      Case 0 : Return $"{a} + {b} = {a + b}"
                      Case 1 : Return $"{Math.Max(a, b)} - {Math.Min(a, b)} = {Math.Abs(a - b)}"
                      Case 2 : Return $"{a} × {b} = {a * b}"
                      Case Else
                          ' Division draws a fresh a from 1 to 99 and takes b from its divisors,
                          ' so the quotient is exact: a = 12 has divisors 1, 2, 3, 4, 6 and 12,
                          ' and b = 4 gives 12 ÷ 4 = 3. The list always holds 1 and a, so it is
                          ' never empty.
                          a = random.Next(1, 100)
                          Dim divisors = Enumerable.Range(1, a).Where(Function(d) a Mod d = 0).ToArray()
                          b = divisors(random.Next(divisors.Length))
                          Return $"{a} ÷ {b} = {a \ b}"
                  End Select
              End Function)
    End Sub

    Private Sub Button34_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button34.Click
        Drill(Function() Split("13 14 15 16 17 18 19 30 40 50 60 70 80 90")(random.Next(14)))
    End Sub

    Private Sub Button21_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button21.Click
        Vox.Rate = TrackBar1.Value
        Vox.Speak(TextBox1.Text, SpeechVoiceSpeakFlags.SVSFlagsAsync)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        Vox.Pause()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Vox.Resume()
    End Sub

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        ' Speaking an empty string with the purge flag drops whatever is queued, which stops the
        ' reading.
        Vox.Speak("", SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
    End Sub
End Class
