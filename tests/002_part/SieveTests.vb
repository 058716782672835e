Imports ラベル配列.My

Public Class SieveTests
    <Fact>
    Public Sub CountsThePrimesAndMovesAFullBlockIntoForm9()
        Ui.Run(Sub()
                   Dim f = MyProject.Forms.Form8
                   f.Show()
                   f.TextBox1.Text = "10000"
                   f.Button1.PerformClick()
                   ' A limit of 10000 gives 1229 primes, the largest being 9973. The first block
                   ' moves to Form9's TextBox1, and the rest stays in RichTextBox1.
                   Assert.Equal("1229", f.Label1.Text)
                   Dim moved = MyProject.Forms.Form9.TextBox1.Text
                   Assert.StartsWith("2,/,3,/,5,/,7,/,11,/,", moved)
                   Assert.InRange(moved.Length, 7478, 7487)
                   Assert.EndsWith(",/,9973", f.RichTextBox1.Text)
                   ' Joining the two texts and splitting on ",/," gives 1229 pieces, so no prime
                   ' is lost or doubled at the cut.
                   Assert.Equal(1229, (moved & f.RichTextBox1.Text).Split({",/,"}, StringSplitOptions.None).Length)
                   ' Form10 stays hidden at this limit.
                   Assert.False(MyProject.Forms.Form10.Visible)

                   ' Limits 0 to 3 give counts 0, 0, 1 and 2, and lists that are empty, empty, "2"
                   ' and "2,/,3", with ",/," only between primes.
                   For Each limit In {"0", "1", "2", "3"}
                       f.TextBox1.Text = limit
                       f.Button1.PerformClick()
                       Assert.Equal({"0", "0", "1", "2"}(CInt(limit)), f.Label1.Text)
                       Assert.Equal({"", "", "2", "2,/,3"}(CInt(limit)), f.RichTextBox1.Text)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingForm8ClosesTheExtraWindows()
        Ui.Run(Sub()
                   Dim f = MyProject.Forms.Form8
                   f.Show()
                   ' Button1 with the box's starting text is enough to open Form9, which closing
                   ' Form8 then disposes.
                   f.Button1.PerformClick()
                   Dim extra = MyProject.Forms.Form9
                   Assert.True(extra.Visible)
                   f.Close()
                   Assert.True(extra.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub RejectsAnEmptyOrTooLargeLimitAndAnyKeyButDigitsAndBackspace()
        Ui.Run(Sub()
                   Dim f = MyProject.Forms.Form8
                   f.Show()
                   Dim texts = Ui.Answer(DialogResult.OK)
                   f.TextBox1.Text = ""
                   f.Button1.PerformClick()
                   f.TextBox1.Text = "1050001"
                   f.Button1.PerformClick()
                   ' An empty box asks for a value, and 1050001 is turned away as above 1050000.
                   ' Neither run changes Label1.
                   Assert.Equal({"値を入力して下さい。", "1050000以下にして下さい"}, texts)
                   Assert.Equal("", f.Label1.Text)

                   For Each key In {"7"c, ControlChars.Back, "a"c, "-"c, "."c}
                       Dim e As New KeyPressEventArgs(key)
                       Ui.Raise(f.TextBox1, "OnKeyPress", e)
                       ' Among these keys, Handled stays False only for 7 and Backspace, so
                       ' letters, minus and the decimal point are refused.
                       Assert.Equal(key <> "7"c AndAlso key <> ControlChars.Back, e.Handled)
                   Next
               End Sub)
    End Sub
End Class
