''' <summary>
''' Runs a 30-question drill on multiplying two square roots. Button1_Click picks random
''' coefficients and radicands, draws the problem onto the rutovas bitmap through the √ drawing
''' helpers, and works out the simplified answer string kota1st. kurikaito compares the typed answer
''' with kota1st, marks the picture and updates the tallies, then calls reportmondai to stamp the
''' marked picture into the canvasall log shown on Form32 and advance monsu. monde has already
''' stamped the unmarked question into that same log slot when it was posed. The flags han, kaitohan
''' and kaisetu carry each question's state between the question, check and solution buttons, and
''' all √ helpers share one scratch bitmap, so each call overwrites the last.
''' </summary>
Public Class Form31
    ''' <summary>
    ''' monsu is the 1-based log slot of the current question and is capped at 30 by Button1_Click;
    ''' monsux and monsuy are its column and row, recomputed by monde and reportmondai.
    ''' </summary>
    Public fa1, ba1, fa2, ba2, naka1, naka2, monsu, monsux, monsuy, uekai As Integer
    Public kotafugo, f1, b1, f2, b2, kota1st, nakast As String
    Public kota1, kota2 As Integer
    Public fukai, yaku As Integer
    Public zenkai As Integer
    ''' <summary>
    ''' Sized from Form32's picture box when this form is created; it holds the question log as
    ''' tiles of 200×50 pixels, 10 rows per column, with columns 250 pixels apart.
    ''' </summary>
    Public canvasall As New Bitmap(Form32.PictureBox1.Width, Form32.PictureBox1.Height)
    Public kirokuhyouji As Boolean
    ''' <summary>
    ''' han is True from the moment a question is posed until its answer is checked; kurikaito does
    ''' nothing while it is False.
    ''' </summary>
    Public han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan is set once an answer has been checked and kaisetu once the solution form has been
    ''' opened; Button1_Click reads both to decide whether to advance monsu, then resets them.
    ''' </summary>
    Public kaitohan, kaisetu As Boolean
    Public monpattern, sisu1, sisu2, maeato As Integer
    Public kotafugokai As Boolean

    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' rutovas holds the question picture, while mgaa with g is a 350×80 scratch tile that every √
    ''' helper clears, draws into and then stamps onto rutovas through ggb.
    ''' </summary>
    Dim rutovas As New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    Dim mgaa As New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    Dim mgbb As New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' The 4-pixel pen draws the overbar of every radical, both in the helpers and on the marked
    ''' answer.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)
    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    Dim rnd As New Random

    Dim fatai As Integer

    ''' <summary>
    ''' The log starts at slot 1, and the record window is shown by default.
    ''' </summary>
    Private Sub Form31_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kirokuhyouji = True
        Button3.Text = "記録非表示"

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

        Label15.Width = 0
        Label15.SendToBack()
    End Sub

    ''' <summary>
    ''' Toggles the record window; when it is turned back on, Form32 is shown again and pointed at
    ''' canvasall.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form32.Hide()
        End If
        If kirokuhyouji = True Then
            Form32.Show()
            Form32.PictureBox1.Image = canvasall
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Button1 stays hidden until the answer is checked or the solution is shown. A question
        ' whose solution was opened but never checked gets its log slot advanced here, before the
        ' limit below. A checked question is advanced in reportmondai instead.
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
        ' After slot 30 has been used, Form34 is shown and no further question is generated.
        If monsu > 30 Then
            Form34.Show()
            Form34.BringToFront()
        Else
            han = True
            Button2.Show()
            ' Label6 counts the questions posed, and kurikaito uses it as the denominator of the
            ' percentage.
            Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
            TextBox5.Text = ""
            Button1.Text = "次の問題"
            Button1.Hide()

            Form33.Close()

            fukai = 1
            uekai = 1

            kotafugo = ""

            Dim rnd As New System.Random
            PictureBox1.BringToFront()

            Dim bto, nobetarutox, bunbobero, kaisu, yy As Integer
            ' Only indexes 1 to 10 are filled and read; they are square-free radicands made from
            ' one or two of the primes 2, 3, 5 and 7, with all single primes listed before their
            ' products.
            Dim rutov(26) As Integer

            rutov(1) = 2
            rutov(2) = 3
            rutov(3) = 5
            rutov(4) = 7
            rutov(5) = 6
            rutov(6) = 10
            rutov(7) = 14
            rutov(8) = 15
            rutov(9) = 21
            rutov(10) = 35

            ' Next's upper bound is exclusive, so fa1 is 1 to 9; a coefficient of 1 becomes an
            ' empty string so that it is not drawn.
            fa1 = rnd.Next(1, 10)
            If fa1 = 1 Then
                f1 = ""
            Else
                f1 = fa1.ToString
            End If

            ' Index 1 to 10 picks one of the listed radicands; fa2 below is limited to 1 to 5.
            ba1 = rutov(rnd.Next(1, 11))
            b1 = ba1.ToString

            fa2 = rnd.Next(1, 6)
            If fa2 = 1 Then
                f2 = ""
            Else
                f2 = fa2.ToString
            End If

            ba2 = rutov(rnd.Next(1, 11))
            b2 = ba2.ToString

            ggb.FillRectangle(Brushes.White, 0, 0, 610, 130)
            yy = 50
            ggb.DrawString(f1, fnbig, Brushes.Black, yy, 40)
            ' Each ruto call stamps a full 350×80 white tile at its x position, so anything to its
            ' right must be drawn after it; this is why "×", f2 and "=" are drawn only after the
            ' radical they follow. Each coefficient character is allowed 27 pixels.
            bto = ruto(f1.Length * 27 + 6 + yy, 40, b1) + (f1.Length * 27) + yy
            ggb.DrawString("×", fnbig, Brushes.Black, bto, 40)
            ggb.DrawString(f2, fnbig, Brushes.Black, bto + 45, 40)
            nobetarutox = bto + (f2.Length * 27) + 51
            bunbobero = ruto(nobetarutox, 40, b2) + nobetarutox + 5
            ggb.DrawString("=", fnbig, Brushes.Black, bunbobero, 40)

            yaku = 1
            ' yaku ends as the last listed value that divides both radicands, which is their
            ' greatest common divisor because primes come before their products; for 6 and 10 only
            ' 2 matches, so yaku is 2. With no match it stays 1.
            For kaisu = 1 To 10
                If ba1 Mod rutov(kaisu) = 0 And ba2 Mod rutov(kaisu) = 0 Then
                    yaku = rutov(kaisu)
                End If
            Next

            ' The divisions are exact because yaku divides both radicands.
            naka1 = ba1 / yaku
            naka2 = ba2 / yaku

            ' √ba1·√ba2 = yaku·√(naka1·naka2). Example: 3√6 × 2√10 gives yaku 2, naka1 3, naka2 5,
            ' kota2 15 and kota1 12, so kota1st is "12√15". naka1 and naka2 are coprime and
            ' square-free, so kota2 has no square factor left.
            kota2 = naka1 * naka2
            kota1 = fa1 * fa2 * yaku

            ' kota2 is 1 when both radicands are equal, e.g. 2√5 × √5, and the answer is then the
            ' plain integer "10".
            If kota2 = 1 Then
                nakast = ""
            Else
                nakast = "√" & kota2.ToString
            End If
            If kota1 = 1 Then
                kota1st = nakast
            Else
                kota1st = kota1.ToString & nakast
            End If

            ' kota1st is empty only when kota1 and kota2 are both 1; "1" keeps the expected answer
            ' from being empty.
            If kota1st = "" Then
                kota1st = "1"
            End If

            PictureBox1.Image = rutovas
            TextBox1.Text = kota1
            TextBox2.Text = kota2

            ' uekai 3 is the value kurikaito requires before it checks an answer.
            uekai = 3
            fukai = 1

            PictureBox2.BringToFront()
            TextBox5.BringToFront()

            TextBox5.Focus()
            TextBox5.Focus()

            ' kaitomae shows the prompt panel, and monde logs the unmarked question in slot monsu.
            kaitomae()
            monde()
            Me.BringToFront()

            If kaitohan = False And kaisetu = True Then
                monsu = monsu + 1
            End If
            kaitohan = False
            kaisetu = False

        End If
    End Sub


    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs)
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs)
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each of the four PictureBox3 panel methods builds a fresh bitmap: prompt, correct, wrong,
    ''' and click-for-next.
    ''' </summary>
    Sub kaitomae()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt As Font = New Font("Arial", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)

        g.DrawString("答えを入れ", fnt, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", fnt, Brushes.DimGray, 10, 65)
        g.Dispose()
        fnt.Dispose()
        PictureBox3.Image = bmp
    End Sub

    Sub kaitogosei()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt As Font = New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)

        g.DrawString("正解", fnt, Brushes.Violet, 16, 36)
        g.Dispose()
        fnt.Dispose()
        PictureBox3.Image = bmp
    End Sub

    Sub kaitogomati()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt As Font = New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)

        g.DrawString("間違い", fnt, Brushes.Gray, 16, 39)
        g.Dispose()
        fnt.Dispose()
        PictureBox3.Image = bmp
    End Sub

    Sub tokikata()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fnt As Font = New Font("Arial", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)

        g.DrawString("次の問題を", fnt, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", fnt, Brushes.DimGray, 20, 65)
        g.Dispose()
        fnt.Dispose()
        PictureBox3.Image = bmp
    End Sub

    Sub monde()
        If kirokuhyouji = True Then
            Form32.Show()
        End If

        ' Slot mapping: monsu 23 gives row 3 and column 3, so the tile goes to (500, 100); monsu
        ' 10 gives row 10 in column 1.
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        Dim mgaa As New Bitmap(PictureBox1.Image)
        Dim ggaa As Graphics = Graphics.FromImage(canvasall)
        ggaa.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        ' Form32's current image is copied and redrawn first, scaled to the box, so earlier tiles
        ' survive; since that image is canvasall itself, the copy is read rather than the bitmap
        ' being drawn into.
        If Form32.PictureBox1.Image IsNot Nothing Then
            Dim canvas00 As New Bitmap(Form32.PictureBox1.Image)
            ggaa.DrawImage(canvas00, 0, 0, Form32.PictureBox1.Width, Form32.PictureBox1.Height)
            canvas00.Dispose()
        End If
        ggaa.DrawImage(mgaa, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        ggaa.Dispose()
        mgaa.Dispose()

        Form32.PictureBox1.Image = canvasall

    End Sub

    ''' <summary>
    ''' Writes into the same slot that monde used for this monsu, so the marked picture replaces the
    ''' unmarked one; it must run after the answer has been drawn into PictureBox1, and only then
    ''' does monsu advance.
    ''' </summary>
    Sub reportmondai()
        If kirokuhyouji = True Then
            Form32.Show()
        End If

        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        Dim mgaa As New Bitmap(PictureBox1.Image)
        Dim ggaa As Graphics = Graphics.FromImage(canvasall)
        ggaa.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        If Form32.PictureBox1.Image IsNot Nothing Then
            Dim canvas00 As New Bitmap(Form32.PictureBox1.Image)
            ggaa.DrawImage(canvas00, 0, 0, Form32.PictureBox1.Width, Form32.PictureBox1.Height)
            canvas00.Dispose()
        End If
        ggaa.DrawImage(mgaa, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        ggaa.Dispose()
        mgaa.Dispose()

        Form32.PictureBox1.Image = canvasall

        monsu = monsu + 1

    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        tokikata()
        ' Before the first question PictureBox1 has no image, so the solution form is not opened
        ' and kaisetu stays False.
        If PictureBox1.Image Is Nothing Then
        Else
            Form33.Show()
            kaisetu = True
            Form33.Focus()
        End If
    End Sub

    Sub kurikaito()
        Dim i As Integer
        Dim a1, a2 As String

        ' A question is checked once: han is set by Button1_Click and cleared below.
        If han = False Then
            Exit Sub
        End If
        Button2.Hide()
        Button1.Show()

        Dim g As Graphics
        ' The marks are drawn on a copy, which then replaces PictureBox1's image.
        Dim mg As New Bitmap(PictureBox1.Image)
        g = Graphics.FromImage(mg)


        If uekai = 3 Then
            ' An empty answer restores the buttons and leaves han True, so the same question can
            ' still be checked.
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                g.Dispose()
                mg.Dispose()
                Exit Sub
            End If
            han = False
            ' This is an exact string match: "12√15" is correct, but "12 √15" or "15√12" is not.
            If kota1st = TextBox5.Text Then
                ' The colour fill starts at x 450 and covers the answer area to the right of "=".
                g.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()

                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                g.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()

                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked = True Then
                    Form33.Show()
                    Form33.Focus()
                End If
            End If
        End If

        ' Uses floating division, so 2 correct out of 3 posed shows "66.6666666666667".
        Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString

        Dim hala, nokori As Integer
        ' Example for "12√15": i is 2 and hala is 543; a1 is "12√" and a2 is "15"; nokori is 73,
        ' so the overbar runs from x 543 to 616.
        i = TextBox5.Text.IndexOf("√")
        hala = (i * 29) + 490 - 5
        If uekai = 3 Then
            If i = -1 Then
                g.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                a1 = TextBox5.Text.Substring(0, i + 1)
                a2 = TextBox5.Text.Substring(i + 1)
                nokori = a2.Length * 29 + 15
                g.DrawString(a1, fnt, Brushes.Black, 450, 40)
                g.DrawLine(rutopen, hala, 45, hala + nokori, 45)
                g.DrawString(a2, fnt, Brushes.Black, hala, 40)
            End If
        End If

        g.Dispose()
        PictureBox1.Image = mg
        PictureBox1.BringToFront()

        ' kaitohan stops the next Button1_Click from advancing monsu a second time, since
        ' reportmondai already advances it.
        kaitohan = True
        reportmondai()

    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' han is cleared once the answer is checked, so a later Enter only moves focus to
            ' Button1 instead of checking again.
            If han = False Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If

        ' R appends √. KeyPress rejects the letter itself, so only the root sign remains in the
        ' text.
        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)

            ' Label15 is a 4-pixel bar acting as the overbar after √; for the text "12√" (length
            ' 3) it is 93 wide at left 587.
            Label15.Width = 180 - (TextBox5.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + (TextBox5.Text.Length * 29)
            Label15.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Removes the bar once no √ is left in the text.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TextBox5.Focus()
        TextBox5.Text = TextBox5.Text + "√"
        TextBox5.Select(TextBox5.Text.Length, 0)

        Label15.Width = 180 - (TextBox5.Text.Length * 29)
        Label15.Height = 4
        Label15.Top = 137
        Label15.Left = 500 + (TextBox5.Text.Length * 29)
        Label15.BringToFront()
    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Allows digits, backspace, "-" and "."; √ can only come from the R key or Button7.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Closing this form also closes the helper forms it opens.
    ''' </summary>
    Private Sub Form31_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form32.Close()
        Form33.Close()

        Form14.Close()

        Form15.Close()
        Form16.Close()
    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" & vbLf & vbLf & "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf & "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf & "　分数の符号の切替えは，「+-」でもできます。", "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

    ''' <summary>
    ''' Calls kurikaito, which returns immediately unless han is still True.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            kurikaito()
        End If
    End Sub

    ''' <summary>
    ''' For a one-character ssc, the removed length equals the number of occurrences.
    ''' </summary>
    Function countchar(ByVal ss As String, ByVal ssc As String) As Integer
        Dim ss2 As String = ss.Replace(ssc, "")
        Return ss.Length - ss2.Length
    End Function

    ''' <summary>
    ''' Estimates a string's drawn width: 31 px per operator, 18 per "-", "(" or ")", 15 per
    ''' half-width space, 40 per full-width space, 30 per other character, plus 7. For "2×(3)" the
    ''' result is 60 + 31 + 36 + 7 = 134.
    ''' </summary>
    Function dotsu(ByVal sss As String) As Integer
        Dim enzan, kigou, hankaku, zenkaku, mozisu As Integer
        enzan = countchar(sss, "×") + countchar(sss, "÷") + countchar(sss, "＋")
        kigou = countchar(sss, "-") + countchar(sss, "(") + countchar(sss, ")")
        hankaku = countchar(sss, " ")
        zenkaku = countchar(sss, "　")
        mozisu = sss.Length - enzan - kigou - hankaku - zenkaku
        dotsu = (mozisu * 30) + (enzan * 31) + (kigou * 18) + (hankaku * 15) + (zenkaku * 40) + 7
    End Function

    ''' <summary>
    ''' Draws √ over sn with a superscript 2, wrapping it as "(-sn)" when fugo is -1, and returns
    ''' the width used. For sn "3" the width is 90 when positive and 153 when negative; an empty sn
    ''' draws nothing and returns 0.
    ''' </summary>
    Function rutonaka2(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugo As Integer, ByVal sn As String) As Integer
        Dim sinum As String, sidai As Object
        If sn = "" Then
            rutonaka2 = 0
        Else
            If fugo = -1 Then
                sinum = "(-" & sn & ")"
                sidai = -4
            Else
                sinum = sn
                sidai = 14
            End If
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(sinum, fnbig, Brushes.Black, 38, 0)
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sinum.Length + 38 - 8 + sidai, 6)
            g.DrawLine(rutopen, 38, 5, 27 * sinum.Length + 20 + 38 + sidai, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            rutonaka2 = 38 + 27 * sinum.Length + 11 + sidai
        End If
    End Function

    ''' <summary>
    ''' Draws √ over ssn, an optional superscript 2 when sisu &gt; 1, and "×nsn" under one bar; an
    ''' empty nsn shifts the bar end back by 10. An empty ssn returns 0 without drawing.
    ''' </summary>
    Function rutosoto(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim mutukako As Integer
        Dim kojitati As String
        If ssn = "" Then
            rutosoto = 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
            If sisu > 1 Then
                mutukako = 22
                g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
            Else
                mutukako = 0
            End If
            If nsn = "" Then
                kojitati = ""
                mutukako = -10
            Else
                kojitati = "×" & nsn
            End If
            g.DrawString(kojitati, fnbig, Brushes.Black, 27 * ssn.Length + 38 + mutukako, 0)
            g.DrawLine(rutopen, 38, 5, 27 * kojitati.Length + 82 + mutukako + 27 * ssn.Length, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            rutosoto = 38 + 27 * kojitati.Length + 34 + mutukako + 27 * ssn.Length
        End If
    End Function

    ''' <summary>
    ''' Needs both strings; it draws √ over "nsn×ssn" and shifts the superscript 2 and the bar by 7
    ''' when sisu &gt; 1.
    ''' </summary>
    Function rutosoto2(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim mutukako As Integer
        Dim kojitati As String
        If nsn = "" Or ssn = "" Then
            rutosoto2 = 0
        Else
            kojitati = nsn & "×" & ssn
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(kojitati, fnbig, Brushes.Black, 38, 0)
            If sisu > 1 Then
                mutukako = 7
                g.DrawString("2", fnsisu, Brushes.Black, 27 * kojitati.Length + 38 + 20 + 7 + mutukako, 6)
            Else
                mutukako = 0
            End If
            g.DrawLine(rutopen, 38, 5, 27 * kojitati.Length + 20 + 38 + 28 + mutukako, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            rutosoto2 = 38 + 27 * kojitati.Length + 10 + 18 + 10 + mutukako
        End If
    End Function

    ''' <summary>
    ''' Returns the stamped width: for "10" it is 38 + 54 + 10 = 102, which Button1_Click adds to x
    ''' to place the next symbol.
    ''' </summary>
    Function ruto(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn As String) As Integer
        If sn = "" Then
            ruto = 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
            g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            ruto = 38 + 27 * sn.Length + 10
        End If
    End Function

    ''' <summary>
    ''' Draws "(√sn)" or "(-√sn)", moving the number and bar 30 px right for the minus, and adds
    ''' sisu as an exponent when it is above 1. For "3", positive, with sisu 2, the returned width
    ''' is 130.
    ''' </summary>
    Function rutokakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal sn As String, ByVal sisu As Integer) As Integer
        Dim yoko1, yoko2 As Integer
        If sn = "" Then
            rutokakko = 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)

            If fugoa = -1 Then
                g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
                yoko2 = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
                yoko2 = 0
            End If


            g.DrawString(sn, fnbig, Brushes.Black, 53 + yoko2, 0)
            g.DrawLine(rutopen, 58 + yoko2, 5, 27 * sn.Length + 73 + yoko2, 5)
            g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + yoko2, 0)

            If sisu > 1 Then
                g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + yoko2, 0)
                yoko1 = 38 + 27 * sn.Length + 65 + yoko2
            Else
                yoko1 = 38 + 27 * sn.Length + 45 + yoko2
            End If

            ggb.DrawImage(mgaa, itix, itiy)
            rutokakko = yoko1
        End If
    End Function

End Class
