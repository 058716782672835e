Imports System.Reflection
Imports 平方根.My

Public Class DrillTests
    ''' <summary>The default instance of FormN, as the program's forms reach each other.</summary>
    Private Shared Function Form(n As Integer) As Object
        ' Reads the My.Forms property FormN by reflection, so the default instance is made on
        ' first use on this thread and is the same object the program reaches by that name. It is
        ' returned as Object, so callers use its members late-bound.
        Return GetType(MyProject.MyForms).GetProperty("Form" & n).GetValue(MyProject.Forms)
    End Function

    ''' <summary>The control of that name anywhere on the form.</summary>
    Private Shared Function Find(f As Control, name As String) As Object
        ' Searches child controls at every depth. Single throws if no control or more than one
        ' control has the name, so a renamed or duplicated control fails the test instead of
        ' matching the wrong one.
        Return f.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Gives the drill's own rnd the draws listed for each upper bound, in turn.</summary>
    Private Shared Sub Script(drill As Object, draws As Dictionary(Of Integer, Integer()))
        ' Swaps the drill's private rnd field for a Draws, so only draws taken through that field
        ' are scripted. If there is no such field, GetField returns Nothing and the call throws.
        drill.GetType().GetField("rnd", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(drill, New Draws(draws))
    End Sub

    ''' <summary>
    ''' A Random whose two-bound Next returns scripted values for each listed upper bound, while
    ''' other bounds and the other overloads stay random.
    ''' </summary>
    Private Class Draws
        Inherits Random
        Private ReadOnly lists As Dictionary(Of Integer, Integer())
        ''' <summary>
        ''' Counts how many values each scripted bound has handed out so far.
        ''' </summary>
        Private ReadOnly taken As New Dictionary(Of Integer, Integer)

        Public Sub New(lists As Dictionary(Of Integer, Integer()))
            Me.lists = lists
        End Sub

        Public Overrides Function [Next](minValue As Integer, maxValue As Integer) As Integer
            If Not lists.ContainsKey(maxValue) Then Return MyBase.Next(minValue, maxValue)
            Dim n = If(taken.ContainsKey(maxValue), taken(maxValue), 0)
            taken(maxValue) = n + 1
            ' Cycles through the list: with {0, 11, 11} for 43, the calls give 0, 11, 11, 0, 11
            ' and so on. For scripted bounds, minValue is not consulted.
            Return lists(maxValue)(n Mod lists(maxValue).Length)
        End Function
    End Class

    ''' <summary>How dark a pixel looks over a white ground, from 0 (black) to 1.</summary>
    Private Shared Function Shade(c As Color) As Single
        ' Opaque black gives 1 − 1 × (1 − 0) = 0, a fully transparent pixel gives 1, and opaque
        ' grey of brightness 0.5 gives 0.5.
        Return 1 - c.A / 255.0F * (1 - c.GetBrightness())
    End Function

    Private Shared Sub LooksSame(expected As Bitmap, actual As Bitmap)
        ' Samples every second pixel both ways over the expected image's size, so actual must be
        ' at least that large. Each sample may differ by up to half the range, which lets
        ' antialiasing through but not ink where there was none.
        For x = 0 To expected.Width - 1 Step 2
            For y = 0 To expected.Height - 1 Step 2
                Assert.InRange(Shade(expected.GetPixel(x, y)) - Shade(actual.GetPixel(x, y)), -0.5, 0.5)
            Next
        Next
    End Sub

    ''' <summary>Makes the next problem, as Button1 does.</summary>
    Private Shared Sub NextProblem(drill As Control)
        ' Calls OnClick directly, which, unlike PerformClick, skips the button's CanSelect and
        ' validation checks.
        Ui.Raise(Find(drill, "Button1"), "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Sub PressEnter(drill As Control, name As String)
        ' Sends Enter to the named control's KeyDown handlers, as if it were typed while that
        ' control had focus.
        Ui.Raise(Find(drill, name), "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    Private Shared Function Scores(drill As Control) As String()
        ' As the assertions below show, the order is problems made, right answers, then wrong
        ' answers. An empty answer adds to neither score, and a wrong one adds to the third.
        Return {Find(drill, "Label6").Text, Find(drill, "Label8").Text, Find(drill, "Label13").Text}
    End Function

    ''' <summary>Types the drill's own expected answer and grades it.</summary>
    Private Shared Sub AnswerRight(drill As Object)
        ' Two-box drills (uekai = 2) take a fraction as the numerator in TextBox7 and the
        ' denominator in TextBox6, e.g. "10√7" and "7". When kota2st is "1" the answer is whole,
        ' so Button5 is pressed first and kota1st goes in TextBox5, as in one-box drills.
        If drill.uekai = 2 AndAlso drill.kota2st <> "1" Then
            Find(drill, "TextBox7").Text = drill.kota1st
            Find(drill, "TextBox6").Text = drill.kota2st
        Else
            If drill.uekai = 2 Then Find(drill, "Button5").PerformClick()
            Find(drill, "TextBox5").Text = drill.kota1st
        End If
        Find(drill, "Button2").PerformClick()
    End Sub

    ''' <summary>
    ''' Whether the picture shows any drawing: in record cell n (1 to 30, 3 columns of 10), or
    ''' anywhere for n = 0.
    ''' </summary>
    Private Shared Function Inked(picture As PictureBox, Optional n As Integer = 0) As Boolean
        If picture.Image Is Nothing Then Return False
        ' Cell n sits in column (n − 1) \ 10 and row (n − 1) Mod 10 of a grid of 250 × 50 cells,
        ' with 3 pixels kept clear on each side. For example, n = 12 checks the rectangle at (253,
        ' 53) sized 194 × 44.
        Return Inked(picture, If(n = 0, New Rectangle(Point.Empty, picture.Image.Size), New Rectangle(((n - 1) \ 10) * 250 + 3, ((n - 1) Mod 10) * 50 + 3, 194, 44)))
    End Function

    Private Shared Function Inked(picture As PictureBox, area As Rectangle) As Boolean
        Dim image = CType(picture.Image, Bitmap)
        ' Every second pixel both ways is checked. Only fully opaque pixels darker than 0.9
        ' brightness count, so a white ground and transparent areas never do, and the area must
        ' lie inside the image or GetPixel throws.
        For x = area.Left To area.Right - 1 Step 2
            For y = area.Top To area.Bottom - 1 Step 2
                Dim c = image.GetPixel(x, y)
                If c.A = 255 AndAlso c.GetBrightness() < 0.9 Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub TheStartMenuOpensEachDrillWithItsBanner()
        Dim titles As New List(Of String), shown As New List(Of Boolean)
        Ui.Run(Sub()
                   Dim app As New MyApplication()
                   ' The timer first ticks once app.Run has started the message loop, and stopping
                   ' it at once makes the clicks run a single time.
                   Dim timer As New Timer With {.Interval = 100}
                   AddHandler timer.Tick,
                       Sub()
                           timer.Stop()
                           For Each drillModule In {1, 3, 4, 5, 6, 7, 8, 9}
                               ' titles.Count + 1 numbers the buttons 1 to 8 in step with the
                               ' modules, so Button2 is checked against Form31 and Button8 against
                               ' Form91.
                               Dim button = Find(Form(1), "Button" & titles.Count + 1)
                               button.PerformClick()
                               Dim drill = Form(drillModule * 10 + 1)
                               titles.Add(button.Text & "=" & Find(drill, "Label3").Text)
                               shown.Add(drill.Visible)
                           Next
                           shown.AddRange({Form(19).Visible, Form(45).Visible, Form(66).Visible, Form(75).Visible, Form(95).Visible})
                           ' Closing the start form lets app.Run return, so the test thread can
                           ' end.
                           Form(1).Close()
                       End Sub
                   timer.Start()
                   app.Run({})
               End Sub)
        Assert.Equal({"ルートの乗法1=ルートの乗法1", "ルートの乗法2=ルートの乗法2", "ルートの乗法3=ルートの乗法3", "ルートの基礎=ルートの基礎",
                      "ルートの除法1=ルートの除法1", "有理化=有理化", "ルートの除法2=ルートの除法2", "ルートの除法3=ルートの除法3"}, titles)
        Assert.All(shown, Sub(visible) Assert.True(visible))
        ' Eight drills plus the five companion windows.
        Assert.Equal(13, shown.Count)
    End Sub

    <Theory, InlineData(1), InlineData(3), InlineData(4), InlineData(5), InlineData(6), InlineData(7), InlineData(8), InlineData(9)>
    Public Sub GradesEachAnswerAndRecordsTheProblem(drillModule As Integer)
        Ui.Run(Sub()
                   Dim drill = Form(drillModule * 10 + 1)
                   drill.Show()
                   ' After Enter on Button1 and a click, one problem is counted. Grading with
                   ' nothing typed then counts it neither right nor wrong.
                   PressEnter(drill, "Button1")
                   Find(drill, "Button1").PerformClick()
                   Find(drill, "Button2").PerformClick()
                   Assert.Equal({"1", "0", "0"}, Scores(drill))

                   AnswerRight(drill)
                   Assert.Equal({"1", "1", "0"}, Scores(drill))
                   ' Enter after grading, in the answer box or on Button1, does not grade again.
                   PressEnter(drill, If(drill.uekai = 2, "TextBox6", "TextBox5"))
                   PressEnter(drill, "Button1")
                   Assert.Equal({"1", "1", "0"}, Scores(drill))

                   Find(drill, "Button1").PerformClick()
                   ' 9999 serves as the wrong answer, in both boxes of a two-box drill.
                   Find(drill, If(drill.uekai = 2, "TextBox7", "TextBox5")).Text = "9999"
                   If drill.uekai = 2 Then Find(drill, "TextBox6").Text = "9999"
                   Find(drill, "Button2").PerformClick()
                   Assert.Equal({"2", "1", "1"}, Scores(drill))

                   ' The record window for drill N is FormN2, e.g. Form32 for module 3. Two
                   ' problems fill cells 1 and 2 and leave cell 3 blank.
                   Dim record = Find(Form(drillModule * 10 + 2), "PictureBox1")
                   Assert.True(Inked(record, 1))
                   Assert.True(Inked(record, 2))
                   Assert.False(Inked(record, 3))
               End Sub)
    End Sub

    <Theory, InlineData(1), InlineData(3), InlineData(4), InlineData(5), InlineData(6), InlineData(7), InlineData(8), InlineData(9)>
    Public Sub ExplainsTheProblemAndOpensTheRuleCards(drillModule As Integer)
        Ui.Run(Sub()
                   Dim drill = Form(drillModule * 10 + 1)
                   drill.Show()
                   Find(drill, "Button1").PerformClick()
                   ' Button6 opens the explanation window FormN3, e.g. Form73 for module 7, and
                   ' its Button1 draws the steps.
                   Find(drill, "Button6").PerformClick()
                   Dim explanation = Form(drillModule * 10 + 3)
                   Assert.True(explanation.Visible)
                   Find(explanation, "Button1").PerformClick()
                   Dim steps As PictureBox = Find(explanation, "PictureBox1")
                   Assert.True(Inked(steps))
                   ' Explaining again shows the same steps.
                   Dim first As New Bitmap(steps.Image)
                   Find(explanation, "Button1").PerformClick()
                   LooksSame(first, steps.Image)

                   Find(explanation, "Button2").PerformClick()
                   Ui.Raise(Find(explanation, "PictureBox3"), "OnClick", EventArgs.Empty)
                   ' The card is Form15 for drills 1 to 5 and Form64 for drills 6 to 9. After the
                   ' card's Button2, the card stays open, and Form14 (drills 1 to 5) or Form17
                   ' (drills 6 to 9) is visible, along with Form16.
                   Dim card = Form(If(drillModule <= 5, 15, 64))
                   Find(card, "Button2").PerformClick()
                   Assert.True(card.Visible)
                   Assert.True(Form(If(drillModule <= 5, 14, 17)).Visible)
                   Assert.True(Form(16).Visible)
               End Sub)
    End Sub

    ''' <summary>
    ''' The table of squares draws each row through one scratch strip: the last row, drawn after
    ''' longer ones, comes out as it does alone.
    ''' </summary>
    <Fact>
    Public Sub TheTableOfSquaresLeavesNothingBehind()
        Ui.Run(Sub()
                   Dim squares = Form(16)
                   squares.Show()
                   Find(squares, "Button1").PerformClick()
                   Dim alone As New 平方根.Form16()
                   ' A fresh Form16 draws only the last row: the first call's result becomes the
                   ' second call's first argument, giving the row that works 17 squared out as 256
                   ' + 33 = 289.
                   alone.nijyou(alone.nijyou(0, 0, "17", "="), 0, "16", "+17+16=256+33=289  である")
                   ' rutovas is private, so it is read from both instances by reflection.
                   Dim rows = GetType(平方根.Form16).GetField("rutovas", BindingFlags.NonPublic Or BindingFlags.Instance)
                   LooksSame(rows.GetValue(alone), rows.GetValue(squares))
                   alone.Dispose()
               End Sub)
    End Sub

    <Theory, InlineData(7), InlineData(8), InlineData(9)>
    Public Sub TakesAFractionOnlyWithItsDenominator(drillModule As Integer)
        Ui.Run(Sub()
                   Dim drill = Form(drillModule * 10 + 1)
                   drill.Show()
                   ' Draws problems until kota2st is not "1", meaning the answer is a fraction.
                   ' Button5 then puts only the numerator in TextBox5, and Label13, the wrong
                   ' count, reads 1.
                   Do
                       NextProblem(drill)
                   Loop While drill.kota2st = "1"
                   Find(drill, "Button5").PerformClick()
                   Find(drill, "TextBox5").Text = drill.kota1st
                   Find(drill, "Button2").PerformClick()
                   Assert.Equal("1", Find(drill, "Label13").Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub MultipliesThreeDifferentPrimes()
        Ui.Run(Sub()
                   Dim drill = Form(11)
                   drill.Show()
                   ' sosuform(43) gives the indices 2, 3, 3 in turn: √2×√3×√3 bumped apart.
                   Script(drill, New Dictionary(Of Integer, Integer()) From {{43, {0, 11, 11}}})
                   ' Bound 43 is scripted but the pattern is not, so problems are drawn until
                   ' pattern 7 comes up with these factors.
                   Do
                       NextProblem(drill)
                   Loop Until drill.monpattern = 7 AndAlso drill.fa1 = 2 AndAlso drill.fa2 = 3
                   ' The second 3 ends up as 5, giving three distinct primes whose product √(2 × 5
                   ' × 3) = √30 needs no simplifying.
                   Assert.Equal({2, 5, 3}, {drill.fa1, drill.ba1, drill.fa2})
                   Assert.Equal("√30", drill.kota1st)
               End Sub)
    End Sub

    <Fact>
    Public Sub MultipliesRootsIntoTheirLowestTerms()
        Ui.Run(Sub()
                   Dim drill = Form(41)
                   drill.Show()
                   ' Always the second pattern, two roots of 2 to 99.
                   Script(drill, New Dictionary(Of Integer, Integer()) From {{5, {4}}})
                   ' Range(2, 98) covers 2 to 99, so a radicand of 12 fails on 4 while 15 passes.
                   ' A failure reports kota1st.
                   For problem = 1 To 300
                       NextProblem(drill)
                       Dim radicand = CInt(Find(drill, "TextBox2").Text)
                       Assert.False(Enumerable.Range(2, 98).Any(Function(i) radicand Mod (i * i) = 0), drill.kota1st)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub DividesRootsIntoTheirLowestTermsAndExplainsThem()
        Ui.Run(Sub()
                   Dim drill = Form(91)
                   drill.Show()
                   ' Each Script call brings a new Draws, so its counts start again. With bound
                   ' 101 giving 97, the expected answer is 1 over 1.
                   Script(drill, New Dictionary(Of Integer, Integer()) From {{5, {3}}, {101, {97}}})
                   NextProblem(drill)
                   Assert.Equal({"1", "1"}, {drill.kota1st, drill.kota2st})

                   Script(drill, New Dictionary(Of Integer, Integer()) From {{5, {3}}, {101, {100, 7}}})
                   NextProblem(drill)
                   ' √100 over √7 is 10 over √7, and multiplying by √7 over √7 gives 10√7 over 7.
                   Assert.Equal({"10√7", "7"}, {drill.kota1st, drill.kota2st})
                   Find(drill, "Button6").PerformClick()
                   Find(Form(93), "Button1").PerformClick()
                   ' √100 over √7 starts as 10 over √7: the 10 is drawn once, centred, clear of the
                   ' left edge.
                   Assert.False(Inked(Find(Form(93), "PictureBox1"), New Rectangle(0, 9, 16, 28)))
               End Sub)
    End Sub

    ''' <summary>
    ''' After 30 problems the drill asks whether to go on: Yes blanks the record and starts again
    ''' from its first cell, No closes the drill.
    ''' </summary>
    <Theory, InlineData(1), InlineData(3), InlineData(4), InlineData(5), InlineData(6), InlineData(7), InlineData(8)>
    Public Sub AfterThirtyProblemsAsksWhetherToGoOn(drillModule As Integer)
        Ui.Run(Sub()
                   Dim drill = Form(drillModule * 10 + 1)
                   drill.Show()
                   ' The first prompt is answered Yes and the second No. After 30 problems, the
                   ' next Button1 click brings up the prompt.
                   Dim texts = Ui.Answer(DialogResult.Yes, DialogResult.No)
                   For Each reply In {DialogResult.Yes, DialogResult.No}
                       Do While drill.monsu <= 30
                           Find(drill, "Button1").PerformClick()
                           AnswerRight(drill)
                       Loop
                       Find(drill, "Button1").PerformClick()
                       Application.DoEvents()
                       ' Yes sets monsu back to 1, so the next problem goes into cell 1 of a blank
                       ' record.
                       If reply = DialogResult.Yes Then
                           Assert.Single(texts)
                           Assert.Equal(1, drill.monsu)
                           Find(drill, "Button1").PerformClick()
                           Dim record = Find(Form(drillModule * 10 + 2), "PictureBox1")
                           Assert.True(Inked(record, 1))
                           Assert.False(Inked(record, 2))
                           AnswerRight(drill)
                       End If
                   Next
                   Assert.Equal(2, texts.Count)
                   Assert.StartsWith("・続ける時は，「はい」を", texts(1))
                   ' No closes the drill, so its default instance is disposed.
                   Assert.True(drill.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheLastDrillFadesInItsPictureThenAsksWhetherToGoOn()
        Ui.Run(Sub()
                   Dim drill = Form(91)
                   drill.Show()
                   Do While drill.monsu <= 30
                       Find(drill, "Button1").PerformClick()
                       AnswerRight(drill)
                   Loop
                   ' No answer is expected until the ending window's Button1 has run.
                   Dim texts = Ui.Answer(DialogResult.Yes)
                   Find(drill, "Button1").PerformClick()
                   Dim ending = Form(94)
                   Assert.True(ending.Visible)
                   Application.DoEvents()
                   Assert.Empty(texts)

                   Dim watch = Stopwatch.StartNew()
                   Find(ending, "Button1").PerformClick()
                   ' The fade-in runs inside the click, so the click alone takes between 9 and 30
                   ' seconds.
                   Assert.InRange(watch.Elapsed.TotalSeconds, 9, 30)
                   Assert.NotNull(Find(ending, "PictureBox1").Image)
                   Assert.Single(texts)
                   Assert.Equal(1, drill.monsu)
                   ' After Yes, monsu is back at 1 and cell 1 of Form92's record is blank.
                   Assert.False(Inked(Find(Form(92), "PictureBox1"), 1))
               End Sub)
    End Sub
End Class
