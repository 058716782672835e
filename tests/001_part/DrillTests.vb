Imports 平方根.My

Public Class DrillTests
    ''' <summary>The default instance of FormN, as the program's forms reach each other.</summary>
    Private Shared Function Form(n As Integer) As Object
        Return GetType(MyProject.MyForms).GetProperty("Form" & n).GetValue(MyProject.Forms)
    End Function

    ''' <summary>The control of that name anywhere on the form.</summary>
    Private Shared Function Find(f As Control, name As String) As Object
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Shared Function Scores(drill As Control) As String()
        Return {Find(drill, "Label6").Text, Find(drill, "Label8").Text, Find(drill, "Label13").Text}
    End Function

    ''' <summary>Types the drill's own expected answer and grades it.</summary>
    Private Shared Sub AnswerRight(drill As Object)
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
        Dim image = CType(picture.Image, Bitmap)
        If image Is Nothing Then Return False
        Dim area = If(n = 0, New Rectangle(Point.Empty, image.Size), New Rectangle(((n - 1) \ 10) * 250 + 3, ((n - 1) Mod 10) * 50 + 3, 194, 44))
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
                   Dim timer As New Timer With {.Interval = 100}
                   AddHandler timer.Tick,
                       Sub()
                           timer.Stop()
                           For Each drillModule In {1, 3, 4, 5, 6, 7, 8, 9}
                               Dim button = Find(Form(1), "Button" & titles.Count + 1)
                               button.PerformClick()
                               Dim drill = Form(drillModule * 10 + 1)
                               titles.Add(button.Text & "=" & Find(drill, "Label3").Text)
                               shown.Add(drill.Visible)
                           Next
                           shown.AddRange({Form(19).Visible, Form(45).Visible, Form(66).Visible, Form(75).Visible, Form(95).Visible})
                           Form(1).Close()
                       End Sub
                   timer.Start()
                   app.Run({})
               End Sub)
        Assert.Equal({"ルートの乗法1=ルートの乗法1", "ルートの乗法2=ルートの乗法2", "ルートの乗法3=ルートの乗法3", "ルートの基礎=ルートの基礎",
                      "ルートの除法1=ルートの除法1", "有理化=有理化", "ルートの除法2=ルートの除法2", "ルートの除法3=ルートの除法3"}, titles)
        Assert.All(shown, Sub(visible) Assert.True(visible))
        Assert.Equal(13, shown.Count)
    End Sub

    <Theory, InlineData(1), InlineData(3), InlineData(4), InlineData(5), InlineData(6), InlineData(7), InlineData(8), InlineData(9)>
    Public Sub GradesEachAnswerAndRecordsTheProblem(drillModule As Integer)
        Ui.Run(Sub()
                   Dim drill = Form(drillModule * 10 + 1)
                   drill.Show()
                   Find(drill, "Button1").PerformClick()
                   Find(drill, "Button2").PerformClick()
                   Assert.Equal({"1", "0", "0"}, Scores(drill))

                   AnswerRight(drill)
                   Assert.Equal({"1", "1", "0"}, Scores(drill))

                   Find(drill, "Button1").PerformClick()
                   Find(drill, If(drill.uekai = 2, "TextBox7", "TextBox5")).Text = "9999"
                   If drill.uekai = 2 Then Find(drill, "TextBox6").Text = "9999"
                   Find(drill, "Button2").PerformClick()
                   Assert.Equal({"2", "1", "1"}, Scores(drill))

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
                   Find(drill, "Button6").PerformClick()
                   Dim explanation = Form(drillModule * 10 + 3)
                   Assert.True(explanation.Visible)
                   Find(explanation, "Button1").PerformClick()
                   Assert.True(Inked(Find(explanation, "PictureBox1")))

                   Find(explanation, "Button2").PerformClick()
                   Ui.Raise(Find(explanation, "PictureBox3"), "OnClick", EventArgs.Empty)
                   Dim card = Form(If(drillModule <= 5, 15, 64))
                   Find(card, "Button2").PerformClick()
                   Assert.True(card.Visible)
                   Assert.True(Form(If(drillModule <= 5, 14, 17)).Visible)
                   Assert.True(Form(16).Visible)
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
                   Dim texts = Ui.Answer(DialogResult.Yes, DialogResult.No)
                   For Each reply In {DialogResult.Yes, DialogResult.No}
                       Do While drill.monsu <= 30
                           Find(drill, "Button1").PerformClick()
                           AnswerRight(drill)
                       Loop
                       Find(drill, "Button1").PerformClick()
                       Application.DoEvents()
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
                   Dim texts = Ui.Answer(DialogResult.Yes)
                   Find(drill, "Button1").PerformClick()
                   Dim ending = Form(94)
                   Assert.True(ending.Visible)
                   Application.DoEvents()
                   Assert.Empty(texts)

                   Dim watch = Stopwatch.StartNew()
                   Find(ending, "Button1").PerformClick()
                   Assert.InRange(watch.Elapsed.TotalSeconds, 9, 30)
                   Assert.NotNull(Find(ending, "PictureBox1").Image)
                   Assert.Single(texts)
                   Assert.Equal(1, drill.monsu)
                   Assert.False(Inked(Find(Form(92), "PictureBox1"), 1))
               End Sub)
    End Sub
End Class
