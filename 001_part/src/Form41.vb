' Runs a drill in multiplying two square roots: Button1_Click makes a problem, draws it into
' PictureBox1 and records it, and kurikaito checks the typed answer, marks the image and records
' it again. Radical images are built one at a time on the shared scratch bitmap mgaa by ruto and
' its sibling functions, then stamped onto rutovas, so those calls must run one after another.
' monde and reportmondai copy the current problem image, shrunk, into slot monsu of canvasall, the
' record sheet that Form42 shows. han, kaitohan and kaisetu carry the state of one problem between
' the button, key and solution handlers, and monsu decides which of the 30 slots is written next.
Imports System.Drawing.Drawing2D

Public Class Form41
    Public fa1, ba1, fa2, ba2, naka1, naka2, monsu, monsux, monsuy, uekai As Integer
    Public kotafugo, f1, b1, f2, b2, kota1st, nakast As String
    Public kota1, kota2, fukai, yaku, zenkai As Integer
    ''' <summary>
    ''' Record sheet for Form42, sized from Form42.PictureBox1 when this form is built, so that form
    ''' must be usable by then. Slots are 250 px apart across and 50 px down, in columns of 10.
    ''' </summary>
    Public canvasall As New Bitmap(Form42.PictureBox1.Width, Form42.PictureBox1.Height)
    Public kirokuhyouji, han, kaitohan, kaisetu As Boolean
    Public sspeed As Integer
    Public monpattern As Integer
    Public sisu1, sisu2, maeato As Integer
    Public kotafugokai As Boolean

    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Problem image shown in PictureBox1. ruto stamps radicals onto it, and kurikaito later draws
    ''' on a copy of it.
    ''' </summary>
    Dim rutovas As New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)

    ''' <summary>
    ''' Scratch image for one radical. Each drawing function clears all 350×80 of it to white and
    ''' stamps the whole rectangle, background included, onto rutovas.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)

    Dim mgbb As New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    ''' <summary>
    ''' fnbig and fnsisu set the glyph sizes that the width formulas in the drawing functions are
    ''' tuned to, about 27 px per character.
    ''' </summary>
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As New Pen(Color.Black, 4)

    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)

    ''' <summary>
    ''' Used only to choose the problem pattern. The numbers themselves come from the local rr in
    ''' Button1_Click.
    ''' </summary>
    Dim rnd As New Random()
    Dim fatai As Integer

    Private Sub Form41_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        kirokuhyouji = True
        Button3.Text = "記録非表示"
        ' monsu starts at slot 1 of the record sheet, the top of the first column.
        monsu = 1
        fukai = 1
        uekai = 2


        Button1.Text = "問題表示"

        TextBox1.Hide()
        TextBox2.Hide()

        sspeed = 0
        kaitohan = False
        kaisetu = False

        kotafugokai = False

        ' Label15 is the bar drawn over the radicand while an answer is typed. Width 0 hides it
        ' until a √ is entered.
        Label15.Width = 0
        Label15.SendToBack()

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form42.Hide()
        End If
        ' Showing the sheet hands canvasall back to Form42, so the records made while it was
        ' hidden appear.
        If kirokuhyouji = True Then
            Form42.Show()
            Form42.PictureBox1.Image = canvasall
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A solution viewed without answering never reaches reportmondai, so monsu is advanced
        ' here to move the record to a new slot, before the limit below. kaitohan prevents a
        ' second advance after an answered problem.
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False

        If monsu > 30 Then
            Form44.Show()
            Form44.BringToFront()
            Exit Sub
        End If

        han = True

        Button2.Show()

        ' Label6 counts the problems shown. kurikaito uses it as the denominator of the success
        ' rate in Label10.
        Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString()

        TextBox5.Text = ""
        Button1.Text = "次の問題"
        Button1.Hide()
        ' Closes any solution window left open from the previous problem.
        Form43.Close()
        fukai = 1
        uekai = 1
        kotafugo = ""

        Dim rr As New Random()
        PictureBox1.BringToFront()

        Dim f() As Integer
        Dim i As Integer
        ReDim f(26)
        ' Entries 1 to 10 are square-free values, because no square above 1 divides them.
        ' rr.Next(1, 11) picks only these 10, so the other entries are never read.
        f(1) = 2
        f(2) = 3
        f(3) = 5
        f(4) = 7
        f(5) = 6
        f(6) = 10
        f(7) = 14
        f(8) = 15
        f(9) = 21
        f(10) = 35


        ' rnd.Next(0, 5) returns 0 to 4, so pattern 1 is chosen for 0 or 1, two times in five.
        If rnd.Next(0, 5) < 2 Then

            monpattern = 1

            ba1 = f(rr.Next(1, 11))
            b1 = ba1.ToString()

            ' The upper bound of Next is exclusive. The coefficient is 1–5 for radicand 2 or 3,
            ' 1–3 for 5, and 1–2 for larger radicands. This keeps fa1²·ba1 small: 5²·3 is 75 and
            ' 2²·35 is 140. No table value is 1, so the first branch is not taken here.
            If ba1 = 1 Then
                fa1 = rr.Next(1, 10)
            ElseIf ba1 >= 2 And ba1 <= 3 Then
                fa1 = rr.Next(1, 6)
            ElseIf ba1 >= 4 And ba1 <= 5 Then
                fa1 = rr.Next(1, 4)
            Else
                fa1 = rr.Next(1, 3)
            End If

            ' f1, f2, b1 and b2 hold the simplified form as text, with a coefficient of 1 left
            ' out.
            If fa1 = 1 Then
                f1 = ""
            Else
                f1 = fa1.ToString()
            End If

            ba2 = f(rr.Next(1, 11))
            b2 = ba2.ToString()

            If ba2 = 1 Then
                fa2 = rr.Next(1, 10)
            ElseIf ba2 >= 2 And ba2 <= 3 Then
                fa2 = rr.Next(1, 6)
            ElseIf ba2 >= 4 And ba2 <= 5 Then
                fa2 = rr.Next(1, 4)
            Else
                fa2 = rr.Next(1, 3)
            End If


            If fa2 = 1 Then
                f2 = ""
            Else
                f2 = fa2.ToString()
            End If


        Else

            monpattern = 2

            ' In this pattern fa1 and fa2 start as whole radicands from 2 to 99. The loop finds
            ' the largest i with i² dividing the radicand: 72 has square factors 4, 9 and 36, so
            ' yaku is 6, giving ba1 2 and fa1 6. The remainder cannot contain another square
            ' factor, because the larger square would have been found.
            fa1 = rr.Next(2, 100)
            fa2 = rr.Next(2, 100)

            yaku = 1
            For i = 2 To 100
                If fa1 Mod (i ^ 2) = 0 Then
                    yaku = i
                End If
            Next
            ' "/" yields a Double. It is exact here because yaku² divides the number, and it is
            ' then stored as an Integer.
            ba1 = fa1 / yaku / yaku
            fa1 = yaku

            yaku = 1
            For i = 2 To 100
                If fa2 Mod (i ^ 2) = 0 Then
                    yaku = i
                End If
            Next
            ba2 = fa2 / yaku / yaku
            fa2 = yaku

            f1 = fa1.ToString
            f2 = fa2.ToString
            b1 = ba1.ToString
            b2 = ba2.ToString
            If fa1 = 1 Then f1 = ""
            If fa2 = 1 Then f2 = ""

        End If

        ggb.FillRectangle(Brushes.White, 0, 0, 610, 130)
        Dim isx, lsx, l4 As Integer
        Dim imrr As String

        ' Rebuilds the unsimplified radicand fa1²·ba1 for display, so 2√3 is shown as √12. ruto
        ' returns the width it used, and the next item is placed from that width.
        imrr = (fa1 * fa1 * ba1).ToString
        isx = ruto(0, 40, imrr)
        ' Order matters: each stamp paints a 350 px wide white block. The "×" goes after the first
        ' stamp, and the "=" must come after the second stamp, which covers the "=" position. For
        ' √12×√18: isx is 102, the second root starts at 162, lsx is 102 and "=" lands at 284.
        ggb.DrawString("×", fnbig, Brushes.Black, isx, 40)
        imrr = (fa2 * fa2 * ba2).ToString
        lsx = ruto(isx + 60, 40, imrr)
        l4 = isx + lsx + 80
        ggb.DrawString("=", fnbig, Brushes.Black, l4, 40)

        ' Takes the largest number that divides both square-free radicands, so what is left
        ' under the root is square-free too. √12×√18 is 2√3×3√2, which share none, giving kota1
        ' 6, kota2 6 and "6√6". √8×√18 gives yaku 2, kota2 1 and "12".
        yaku = 1
        For i = 1 To ba1
            If ba1 Mod i = 0 And ba2 Mod i = 0 Then
                yaku = i
            End If
        Next

        naka1 = ba1 / yaku
        naka2 = ba2 / yaku
        kota2 = naka1 * naka2
        kota1 = fa1 * fa2 * yaku

        ' The answer text joins the coefficient and "√" plus the radicand. Either part is left out
        ' when it equals 1, so the result is "6√6", "12" or "√6". The text falls back to "1" only
        ' if both parts are 1.
        If kota2 = 1 Then
            nakast = ""
        Else
            nakast = "√" + kota2.ToString
        End If
        If kota1 = 1 Then
            kota1st = nakast
        Else
            kota1st = kota1.ToString + nakast
        End If
        If kota1st = "" Then kota1st = "1"

        PictureBox1.Image = rutovas
        ' Hidden boxes keep the coefficient and radicand of the answer. uekai 3 is the mode in
        ' which kurikaito checks TextBox5.
        TextBox1.Text = kota1
        TextBox2.Text = kota2
        uekai = 3
        fukai = 1

        PictureBox2.BringToFront()
        TextBox5.BringToFront()
        TextBox5.Focus()

        TextBox5.Focus()
        ' kaitomae shows the typing prompt. monde then records the unanswered problem in slot
        ' monsu, so a problem that is only viewed still appears on the sheet.
        kaitomae()

        monde()

        Me.BringToFront()
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False

    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            'キーが押されたときに 0～9 以外なら
            '何もせずイベントをキャンセルする
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            'キーが押されたときに 0～9 以外なら
            '何もせずイベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' kaitomae, kaitogosei, kaitogomati and tokikata each paint a fresh image for PictureBox3: the
    ''' answer prompt, the correct mark, the wrong mark and the "next problem" note. Each method's
    ''' local g hides the field g, so mgaa is not touched.
    ''' </summary>
    Public Sub kaitomae()
        Dim p20 As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(p20)
        Dim fn As New Font("Arial", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", fn, Brushes.DimGray, 10, 65)

        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = p20

    End Sub
    Public Sub kaitogosei()
        Dim p20 As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(p20)
        Dim fn As New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", fn, Brushes.Violet, 16, 36)

        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = p20

    End Sub
    Public Sub kaitogomati()
        Dim p20 As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(p20)
        Dim fn As New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", fn, Brushes.Gray, 16, 39)
        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = p20

    End Sub
    Public Sub tokikata()

        Dim p20 As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(p20)
        Dim fn As New Font("Arial", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", fn, Brushes.DimGray, 20, 65)

        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = p20

    End Sub

    Public Sub monde()

        If kirokuhyouji = True Then
            Form42.Show()
        End If

        ' Maps slot monsu to a column and row: monsu 23 gives row 3 and column 3, drawn at x 500,
        ' y 100. Multiples of 10 take row 10 instead of 0. Math.Ceiling returns a Double that is
        ' stored as an Integer.
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If

        monsux = Math.Ceiling(monsu / 10)
        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(canvasall)

        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Draws the sheet Form42 currently shows back onto canvasall, stretched to its size,
        ' before adding this slot.
        If Form42.PictureBox1.Image IsNot Nothing Then
            Dim p1 As New Bitmap(Form42.PictureBox1.Image)
            g.DrawImage(p1, 0, 0, Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            p1.Dispose()
        End If

        ' Shrinks the 631×130 problem image to 200×50 for its slot.
        g.DrawImage(p, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        p.Dispose()

        Form42.PictureBox1.Image = canvasall

    End Sub
    ''' <summary>
    ''' Same as monde, so the marked image overwrites the slot monde filled for this problem. It
    ''' then advances monsu so the next problem takes the next slot.
    ''' </summary>
    Public Sub reportmondai()
        If kirokuhyouji = True Then
            Form42.Show()
        End If

        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If

        monsux = Math.Ceiling(monsu / 10)
        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(canvasall)

        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        If Form42.PictureBox1.Image IsNot Nothing Then
            Dim p1 As New Bitmap(Form42.PictureBox1.Image)
            g.DrawImage(p1, 0, 0, Form42.PictureBox1.Width, Form42.PictureBox1.Height)
            p1.Dispose()
        End If

        g.DrawImage(p, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        p.Dispose()

        Form42.PictureBox1.Image = canvasall

        monsu = monsu + 1

    End Sub
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        kurikaito()

    End Sub


    ''' <summary>
    ''' Shows the solution window only when a problem image exists. kaisetu then tells Button1_Click
    ''' to advance monsu if the problem was never answered.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click

        Button1.Show()
        Button2.Hide()
        tokikata()
        If PictureBox1.Image Is Nothing Then
        Else
            Form43.Show()
            kaisetu = True
            Form43.Focus()
        End If

    End Sub

    Public Sub kurikaito()
        ' A problem is checked once: han is set by Button1_Click and cleared below.
        If han = False Then
            Exit Sub
        End If

        ' Buttons are swapped first. The empty-answer branch below swaps them back.
        Button2.Hide()
        Button1.Show()

        ' Marks a copy of the problem image and swaps it in at the end, so reportmondai records
        ' the marked version.
        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(p)

        If uekai = 3 Then
            ' An empty answer ends without clearing han, so the same problem can still be checked.
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                g.Dispose()
                p.Dispose()
                Exit Sub
            End If
            han = False

            ' Exact text comparison: for √12×√18 only "6√6" is accepted, not "√216" or "6 √6". The
            ' area from x 450, where the answer is drawn, turns light cyan when right and yellow
            ' when wrong.
            If kota1st = TextBox5.Text Then
                g.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString()
            Else
                g.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString()
                If CheckBox1.Checked Then
                    Form43.Show()
                    Form43.Focus()
                End If

            End If

        End If

        ' Success rate as a Double from the correct count over the problem count: 3 of 4 gives
        ' "75", and 1 of 3 gives "33.33…".
        Label10.Text = (Integer.Parse(Label8.Text) * 100 / Integer.Parse(Label6.Text)).ToString

        Dim zikei, angle, ct As Integer
        Dim lfstr, rgstr As String

        ' The answer is redrawn at x 450, about 29 px per character, with a bar over the part
        ' after the √. For "6√6", zikei is 1 and ct is 514, and the bar runs from 514 to 558.
        zikei = TextBox5.Text.IndexOf("√")

        ct = zikei * 29 + 490 - 5

        If uekai = 3 Then
            If zikei = -1 Then
                g.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                lfstr = TextBox5.Text.Substring(0, zikei + 1)
                rgstr = TextBox5.Text.Substring(zikei + 1)  ';ルート内部
                angle = rgstr.Length * 29 + 15
                g.DrawString(lfstr, fnt, Brushes.Black, 450, 40)
                g.DrawLine(rutopen, ct, 45, ct + angle, 45)
                g.DrawString(rgstr, fnt, Brushes.Black, ct, 40)
            End If
        End If

        g.Dispose()
        PictureBox1.Image = p
        PictureBox1.BringToFront()

        ' kaitohan tells Button1_Click that reportmondai has already advanced monsu for this
        ' problem.
        kaitohan = True

        reportmondai()

    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' han is true only between showing a problem and its check, so a later Enter moves
            ' focus to Button1 instead of checking again.
            If han = False Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If


        ' R inserts √ at the end of the text, and TextBox5_KeyPress cancels the letter itself.
        ' Label15 then shows a bar after the text: with "6√", length 2, it is 122 px wide starting
        ' at x 558.
        If e.KeyCode = Keys.R Then

            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 180 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + TextBox5.Text.Length * 29
            Label15.BringToFront()

        End If

    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged

        ' When the √ is deleted, the bar is hidden again.
        If TextBox5.Text.IndexOf("√") = -1 Then

            Label15.Width = 0
            Label15.SendToBack()

        End If

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TextBox5.Focus()
        TextBox5.Text = TextBox5.Text + "√"
        TextBox5.Select(TextBox5.Text.Length, 0)
        Label15.Width = 180 - TextBox5.Text.Length * 29
        Label15.Height = 4
        Label15.Top = 137
        Label15.Left = 500 + TextBox5.Text.Length * 29
        Label15.BringToFront()

    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress

        ' Only digits, Backspace, "-" and "." may be typed. The √ gets in only through the R key
        ' or Button7, which change Text directly.
        If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then

            If e.KeyChar <> Chr(Keys.Back) And e.KeyChar <> "-"c Then
            If e.KeyChar <> "."c Then

                'キーが押されたときに 0～9 以外なら
                '何もせずイベントをキャンセルする
                e.Handled = True

            End If
            End If
        End If

    End Sub

    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closing this form also closes the record, solution and other forms it may have opened.
        Form42.Close()
        Form43.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()

    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)

        MessageBox.Show("カーソルがTextBox内にあるとき" + vbLf + vbLf +
                         "　分数と整数の切替えは，「/」でも切替えができます。" + vbLf + vbLf +
                         "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" + vbLf + vbLf +
                         "　分数の符号の切替えは，「+-」でもできます。",
                        "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown

        If e.KeyCode = Keys.Enter Then
            kurikaito()

        End If

    End Sub
    ''' <summary>
    ''' Counts occurrences by the length lost when removing them: "1×2×3" with "×" gives 5 − 3 = 2.
    ''' For a search string longer than one character, the result is the count times its length.
    ''' </summary>
    Public Function countchar(ByVal ss As String, ByVal ssc As String) As Integer

        Dim s As String = ""
        Dim i As Integer

        s = ss.Replace(ssc, "")
        i = ss.Length - s.Length
        Return i

    End Function


    ''' <summary>
    ''' Estimates the drawn width of a string in pixels: 30 per ordinary character, 31 per ×, ÷ or
    ''' ＋, 18 per "-", "(" or ")", 15 per half-width space, 40 per full-width space, plus 7.
    ''' "(-3)×2" gives 2·30 + 31 + 3·18 + 7 = 152.
    ''' </summary>
    Public Function dotsu(sss As String) As Integer

        Dim kigousu, kakeru, waru, plus, minus, kakko1, kakko2, hankaku, zenkaku, mozisu As Integer

        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        kigousu = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        kigousu = kigousu + minus + kakko1 + kakko2
        hankaku = countchar(sss, " ")
        kigousu = kigousu + hankaku
        zenkaku = countchar(sss, "　")
        kigousu = kigousu + zenkaku
        mozisu = sss.Length - kigousu
        dotsu = mozisu * 30 + (kakeru + waru + plus) * 31 + (minus + kakko1 + kakko2) * 18 + hankaku * 15 + zenkaku * 40 + 7

    End Function

    ''' <summary>
    ''' Draws √ over sn, or over "(-sn)" when fugo is −1, with a small "2" after it, and stamps it
    ''' at (itix, itiy). It returns the width used: sn "3" with fugo 1 gives 38 + 27 + 11 + 14 = 90.
    ''' Empty sn draws nothing and returns 0.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim ngo As String
        Dim ngox As Object

        If sn = "" Then
            rutonaka2 = 0
            Exit Function
        End If

        If fugo = -1 Then
            ngo = "(-" + sn + ")"
            ngox = -4
        Else
            ngo = sn
            ngox = 14
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ngo, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * ngo.Length + 38 - 8 + ngox, 6)
        g.DrawLine(rutopen, 38, 5, 27 * ngo.Length + 20 + 38 + ngox, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        rutonaka2 = 38 + 27 * ngo.Length + 11 + ngox

    End Function

    ''' <summary>
    ''' Draws √ over ssn, then an optional small "2" when sisu is over 1, then "×nsn", all under one
    ''' bar. With nsn "5", ssn "3" and sisu 2 it returns 38 + 54 + 34 + 22 + 27 = 175. An empty nsn
    ''' drops the "×" part and sets kuku1 to −10.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim ngo As String

        If ssn = "" Then
            rutosoto = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        Dim kuku1 As Integer
        If sisu > 1 Then
            kuku1 = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            kuku1 = 0

        End If


        If nsn = "" Then
            ngo = ""
            kuku1 = -10
        Else
            ngo = "×" + nsn

        End If

        g.DrawString(ngo, fnbig, Brushes.Black, 27 * ssn.Length + 38 + kuku1, 0)

        g.DrawLine(rutopen, 38, 5, 27 * ngo.Length + 82 + kuku1 + 27 * ssn.Length, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        rutosoto = 38 + 27 * ngo.Length + 34 + kuku1 + 27 * ssn.Length


    End Function

    ''' <summary>
    ''' Draws one radical over "nsn×ssn", with a small "2" after it when sisu is over 1. It returns
    ''' 38 + 27·length + 38 + kuku1, so "2×3" with sisu 1 gives 157. It draws nothing and returns 0
    ''' if either part is empty.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim sn As String

        If nsn = "" Or ssn = "" Then
            rutosoto2 = 0
            Exit Function
        End If
        sn = nsn + "×" + ssn

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        Dim kuku1 As Integer
        If sisu > 1 Then
            kuku1 = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sn.Length + 20 + 38 + 7 + kuku1, 6)
        Else
            kuku1 = 0

        End If

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38 + 28 + kuku1, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        rutosoto2 = 38 + 27 * sn.Length + 10 + 18 + 10 + kuku1

    End Function

    ''' <summary>
    ''' Plain √sn, about 27 px per character. "12" returns 38 + 54 + 10 = 102, which Button1_Click
    ''' uses to place the next item.
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer

        If sn = "" Then
            ruto = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        ruto = 38 + 27 * sn.Length + 10

    End Function
    ''' <summary>
    ''' Draws "(√sn)", or "(-√sn)" when fugoa is −1, which shifts everything 30 px right. The
    ''' exponent sisu is written after it only when it exceeds 1. The return value is the width
    ''' used: sn "3", fugoa 1 and sisu 2 give 38 + 27 + 65 = 130.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer

        If sn = "" Then
            rutokakko = 0
            Exit Function
        End If


        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        Dim left, bun As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            left = 30

        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            left = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + left, 0)
        g.DrawLine(rutopen, 58 + left, 5, 27 * sn.Length + 73 + left, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + left, 0)
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + left, 0)
            bun = 38 + 27 * sn.Length + 65 + left
        Else
            bun = 38 + 27 * sn.Length + 45 + left
        End If

        ggb.DrawImage(mgaa, itix, itiy)

        rutokakko = bun


    End Function

End Class
