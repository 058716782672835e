Public Class Form51
    ''' <summary>
    ''' Sized from Form52.PictureBox1 when the form is constructed, so that record picture box must
    ''' already have its final size; this bitmap accumulates one thumbnail per problem and is
    ''' reassigned to Form52.PictureBox1.Image after each stamp.
    ''' </summary>
    Public canvasall As Bitmap = New Bitmap(Form52.PictureBox1.Width, Form52.PictureBox1.Height)
    ''' <summary>
    ''' monsu is the 1-based number of the current problem and selects its record cell; monsux and
    ''' monsuy are the column and row derived from it in monde and reportmondai.
    ''' </summary>
    Public fa1, ba1, fa2, ba2, naka1, naka2, monsu, monsux, monsuy As Integer
    Public uekai As Integer
    Public kotafugo As String, f1 As String, b1 As String, f2 As String, b2 As String, kota1st As String, nakast As String
    Public kota1 As Integer, kota2 As Integer
    Public fukai As Integer, yaku As Integer
    Public zenkai As Integer
    Public canvas As Bitmap = New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Problem strip: Button1_Click whites it out, draws the prompt onto it through ggb, and shows
    ''' it in PictureBox1; kurikaito later copies it to add the typed answer.
    ''' </summary>
    Dim rutovas As Bitmap = New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Scratch bitmap shared by every ruto-family function: each call repaints the whole 350×80
    ''' area white before drawing, so only the latest radical survives before it is stamped onto
    ''' rutovas.
    ''' </summary>
    Dim mgaa As Bitmap = New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    Dim mgbb As Bitmap = New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As Pen = New Pen(Color.Black, 4)
    Dim fnt As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim rnd As New Random()
    Dim fatai As Integer
    Public kirokuhyouji As Boolean
    Public han As Boolean
    Public sspeed As Integer
    Public kaitohan As Boolean, kaisetu As Boolean
    Public monpattern As Integer
    Public sisu1 As Integer, sisu2 As Integer
    Public maeato As Integer
    Public kotafugokai As Boolean
    ''' <summary>
    ''' Sets the start state: the record window is shown by default, problem numbering starts at 1,
    ''' the answer text boxes are hidden, and the √ overline bar Label15 is collapsed to zero width.
    ''' </summary>
    Private Sub Form51_Load(sender As Object, e As EventArgs) Handles MyBase.Load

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
    ''' Toggles the record window; when it becomes visible again it is re-pointed at canvasall, so
    ''' thumbnails stamped while it was hidden still appear.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form52.Hide()
        End If
        If kirokuhyouji Then
            Form52.Show()
            Form52.PictureBox1.Image = canvasall
        End If
    End Sub

    ''' <summary>
    ''' If the explanation was opened (kaisetu) without an answer (kaitohan False), the current
    ''' record cell is left as is and monsu moves on. After an answer, reportmondai has already
    ''' advanced it, so it is not incremented twice.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If (kaitohan = False) And kaisetu Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
        ' Past problem 30 the sheet's three columns of ten cells are full, so Form54 is shown and
        ' no new problem is made.
        If monsu > 30 Then
            Form54.Show()
            Form54.BringToFront()
            Exit Sub
        End If

        ' Re-arms grading; kurikaito refuses to grade while han is False.
        han = True

        Button2.Show()
        ' Label6 counts problems shown and is the denominator of the accuracy percentage in
        ' kurikaito, so it must be incremented before any grading.
        Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
        TextBox5.Text = ""
        Button1.Text = "次の問題"
        Button1.Hide()
        Form53.Close()
        fukai = 1
        uekai = 1
        kotafugo = ""

        Dim rnd As New Random()

        PictureBox1.BringToFront()
        Dim rutomado As Integer
        Dim minusx As Integer
        ' Only indices 1–10 are filled and read, because rnd.Next(1, 11) returns 1 to 10. The
        ' values are square-free, so fa1²·ba1 always simplifies to exactly fa1√ba1.
        Dim monnaka() As Integer = New System.Int32(26) {}

        monnaka(1) = 2
        monnaka(2) = 3
        monnaka(3) = 5
        monnaka(4) = 6
        monnaka(5) = 7
        monnaka(6) = 10
        monnaka(7) = 14
        monnaka(8) = 15
        monnaka(9) = 21
        monnaka(10) = 35

        monpattern = 0
        ggb.FillRectangle(Brushes.White, 0, 0, 610, 130)

        Dim mon As String

        Select Case 5
            Case 1
                monpattern = 1
                fa1 = Me.rnd.Next(2, 26)
                f1 = fa1.ToString
                rutomado = ruto(200, 40, (fa1 * fa1).ToString) + 5
                ggb.DrawString("=", fnbig, Brushes.Black, rutomado + 200, 40)
                kota1st = f1
            Case 2
                monpattern = 2
                fa1 = Me.rnd.Next(2, 26)
                f1 = "-" + fa1.ToString
                rutomado = rutonaka2(200, 40, -1, fa1.ToString) + 5
                ggb.DrawString("=", fnbig, Brushes.Black, rutomado + 200, 40)
                kota1st = fa1.ToString
            Case 3 To 4
                monpattern = 3
                ba1 = monnaka(rnd.Next(1, 11))
                b1 = ba1.ToString
                Select Case ba1
                    Case 1
                        fa1 = rnd.Next(2, 10)
                    Case 2 To 3
                        fa1 = Me.rnd.Next(2, 10)
                    Case 4 To 5
                        fa1 = Me.rnd.Next(2, 10)
                    Case Else
                        fa1 = rnd.Next(2, 3)
                End Select
                f1 = fa1.ToString
                mon = (fa1 * fa1 * ba1).ToString
                rutomado = ruto(200, 40, mon)
                ggb.DrawString("=", fnbig, Brushes.Black, rutomado + 200, 40)
                kota1st = f1 + "√" + b1
            ' Branch for the problem f2√(fa1²·ba1). Example: ba1=3, fa1=4, fa2=5 gives the prompt
            ' 5√48 and the expected answer "20√3". The local rnd from Button1_Click supplies ba1
            ' and fa1, and the field Me.rnd supplies fa2.
            Case 5
                monpattern = 4
                ba1 = monnaka(rnd.Next(1, 11))
                b1 = ba1.ToString
                ' fa1 is 2–9 for ba1 of 2, 3 or 5. The larger values 6, 7, 10, 14, 15, 21 and 35
                ' fall to Case Else, where rnd.Next(2, 3) always yields 2, keeping the radicand
                ' small.
                Select Case ba1
                    Case 1
                        fa1 = rnd.Next(2, 10)
                    Case 2 To 3
                        fa1 = Me.rnd.Next(2, 10)
                    Case 4 To 5
                        fa1 = Me.rnd.Next(2, 10)
                    Case Else
                        fa1 = rnd.Next(2, 3)
                End Select
                fa2 = Me.rnd.Next(2, 6)
                f2 = fa2.ToString
                ' Horizontal room taken by the coefficient at 27 px per digit plus a 10 px gap.
                ' For a single digit this is 37, so the radical starts at x=237.
                minusx = f2.Length * 27 + 10
                ggb.DrawString(f2, fnbig, Brushes.Black, 200, 40)
                mon = (fa1 * fa1 * ba1).ToString
                rutomado = ruto(minusx + 200, 40, mon)
                ' ruto returns the radical's width relative to where it was placed. For "48" that
                ' is 102, so "=" lands at 37+102+210=349.
                ggb.DrawString("=", fnbig, Brushes.Black, minusx + rutomado + 210, 40)
                ' kota1st is the exact string kurikaito compares against, e.g. fa1=4, fa2=5,
                ' b1="3" gives "20√3". Answers with spaces, a different order, or an unsimplified
                ' form count as wrong.
                kota1st = (fa1 * fa2).ToString + "√" + b1
        End Select
        PictureBox1.Image = rutovas
        TextBox1.Text = kota1st
        TextBox2.Text = kota2
        ' kurikaito grades and draws the answer only when uekai is 3, so this must be set after
        ' the prompt is built.
        uekai = 3
        fukai = 1

        PictureBox2.BringToFront()
        TextBox5.BringToFront()
        TextBox5.Focus()
        TextBox5.Focus()

        kaitomae()
        ' Stamps the ungraded prompt into cell monsu of the record sheet; kurikaito later
        ' overwrites the same cell through reportmondai with the graded picture.
        monde()
        Me.BringToFront()
        If (kaitohan = False) And kaisetu Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Passes only digits 0–9 and Backspace.
        If (e.KeyChar < ChrW(Keys.D0) OrElse ChrW(Keys.D9) < e.KeyChar) AndAlso
           e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs)
        If (e.KeyChar < ChrW(Keys.D0) OrElse ChrW(Keys.D9) < e.KeyChar) AndAlso
           e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Answer-panel images kaitomae, kaitogosei, kaitogomati and tokikata each build a fresh bitmap
    ''' of PictureBox3's size and dispose only the Graphics and Font, because the bitmap stays in
    ''' use as PictureBox3.Image.
    ''' </summary>
    Sub kaitomae()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        Dim fn As New Font("Arial", 20)

        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", fn, Brushes.DimGray, 10, 65)

        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = canvas
    End Sub

    Sub kaitogosei()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        Dim fn As New Font("Arial", 40, FontStyle.Bold)

        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", fn, Brushes.Violet, 16, 36)

        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = canvas
    End Sub
    Sub kaitogomati()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        Dim fn As New Font("Arial", 30)

        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", fn, Brushes.Gray, 16, 39)

        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = canvas
    End Sub

    Sub tokikata()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        Dim fn As New Font("Arial", 20)

        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", fn, Brushes.DimGray, 20, 65)

        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = canvas
    End Sub

    ''' <summary>
    ''' Draws the current PictureBox1 image, scaled to 200×50, into a grid of 10 rows by 250 px
    ''' columns. Example: monsu=23 gives monsuy=3 and monsux=3, i.e. the cell at (500, 100). Problem
    ''' 10 maps to row 10 of column 1 because a remainder of 0 is turned into 10.
    ''' </summary>
    Public Sub monde()
        If kirokuhyouji Then
            Form52.Show()
        End If
        monsuy = monsu Mod 10
        If monsuy = 0 Then monsuy = 10

        monsux = Math.Ceiling(monsu / 10)
        Dim bitmap As Bitmap = New Bitmap(PictureBox1.Image)
        Dim gc As Graphics = Graphics.FromImage(canvasall)
        gc.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        ' The existing record image is first drawn back over canvasall, stretched to the picture
        ' box size, so earlier cells are preserved and then the new cell is added on top.
        If Form52.PictureBox1.Image IsNot Nothing Then
            Dim bmp As Bitmap = New Bitmap(Form52.PictureBox1.Image)
            gc.DrawImage(bmp, 0, 0, Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            bmp.Dispose()
        End If

        gc.DrawImage(bitmap, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        gc.Dispose()
        bitmap.Dispose()

        Form52.PictureBox1.Image = canvasall
    End Sub

    ''' <summary>
    ''' Same stamping as monde, used after grading so the graded picture replaces the prompt in the
    ''' current cell; it then advances monsu so the next problem goes into a new cell.
    ''' </summary>
    Sub reportmondai()
        If kirokuhyouji Then
            Form52.Show()
        End If
        monsuy = monsu Mod 10
        If monsuy = 0 Then monsuy = 10

        monsux = Math.Ceiling(monsu / 10)
        Dim bitmap As Bitmap = New Bitmap(PictureBox1.Image)
        Dim gc As Graphics = Graphics.FromImage(canvasall)
        gc.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        If Form52.PictureBox1.Image IsNot Nothing Then
            Dim bmp As Bitmap = New Bitmap(Form52.PictureBox1.Image)
            gc.DrawImage(bmp, 0, 0, Form52.PictureBox1.Width, Form52.PictureBox1.Height)
            bmp.Dispose()
        End If

        gc.DrawImage(bitmap, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        gc.Dispose()
        bitmap.Dispose()

        Form52.PictureBox1.Image = canvasall
        monsu = monsu + 1
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        kurikaito()

    End Sub

    ''' <summary>
    ''' Opens the explanation window (Form53) and sets kaisetu. That makes the next Button1 click
    ''' skip to a new record cell if no answer was graded.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click

        Button1.Show()
        Button2.Hide()
        tokikata()
        If PictureBox1.Image Is Nothing Then Exit Sub
        Form53.Show()
        kaisetu = True
        Form53.Focus()
    End Sub

    ''' <summary>
    ''' Grades TextBox5 against kota1st, paints the answer area of a copy of the problem strip cyan
    ''' (correct) or yellow (wrong), redraws the typed answer with an overline after √, updates the
    ''' counters, and records the result through reportmondai.
    ''' </summary>
    Sub kurikaito()
        ' A problem is graded once: han is set by Button1_Click and cleared below.
        If Not han Then Exit Sub

        Button2.Hide()
        Button1.Show()

        Dim picbmp As Bitmap = New Bitmap(PictureBox1.Image)
        Dim gpic As Graphics = Graphics.FromImage(picbmp)

        If uekai = 3 Then
            ' An empty answer undoes the button swap and leaves han True, so the learner can still
            ' answer this problem.
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                gpic.Dispose()
                picbmp.Dispose()
                Exit Sub
            End If
            han = False
            If kota1st = TextBox5.Text Then
                gpic.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gpic.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked Then
                    Form53.Show()
                    Form53.Focus()
                End If
            End If
        End If
        ' The "/" operator yields a Double, so 2 correct out of 3 shows 66.666…; Label6 is at
        ' least 1 here because Button1_Click incremented it first.
        Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString

        Dim b1 As Integer, iux As Integer, byy As Integer
        iux = TextBox5.Text.IndexOf("√")
        ' Each typed character is taken as about 29 px wide from x=450 plus a 35 px offset. For
        ' "20√3", iux=2 gives byy=543, and the overline spans 543 to 587 (b1=1·29+15) over the
        ' "3".
        byy = iux * 29 + 490 - 5


        If uekai = 3 Then
            If iux = -1 Then
                gpic.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                Dim six, six2 As String
                ' six keeps everything up to and including the √ and six2 the radicand. Only the
                ' first √ splits the text, so any later √ is drawn as part of six2.
                six = TextBox5.Text.Substring(0, iux + 1)
                six2 = TextBox5.Text.Substring(iux + 1)
                b1 = six2.Length * 29 + 15
                gpic.DrawString(six, fnt, Brushes.Black, 450, 40)

                gpic.DrawLine(rutopen, byy, 45, byy + b1, 45)
                gpic.DrawString(six2, fnt, Brushes.Black, byy, 40)
            End If

        End If
        gpic.Dispose()
        PictureBox1.Image = picbmp
        PictureBox1.BringToFront()
        ' Marks the problem as answered so the next Button1 click does not advance monsu a second
        ' time.
        kaitohan = True

        reportmondai()

    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not han Then
                Button1.Focus()
                Exit Sub
            End If
            ' Grading clears han, so a later Enter in the box only moves focus instead of grading
            ' again. Only a new problem sets it True.
            kurikaito()
        End If
        ' R appends √ because KeyPress filters the letter itself out. Label15 then becomes a 4 px
        ' bar starting just after the text, as the on-screen overline. Example: "2√" (length 2)
        ' gives width 122 at left 558.
        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 180 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 450 + 50 + TextBox5.Text.Length * 29
            Label15.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Removes the overline bar once no √ remains, e.g. after it is deleted with Backspace.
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
        Label15.Width = 180 - TextBox5.Text.Length * 29
        Label15.Height = 4
        Label15.Top = 137
        Label15.Left = 450 + 50 + TextBox5.Text.Length * 29
        Label15.BringToFront()
    End Sub


    ''' <summary>
    ''' Passes digits, Backspace, '-' and '.'. √ can only be entered through the R key or Button7.
    ''' </summary>
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < ChrW(Keys.D0) OrElse ChrW(Keys.D9) < e.KeyChar) AndAlso
           e.KeyChar <> ControlChars.Back AndAlso
           e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then e.Handled = True
    End Sub

    Private Sub Form51_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form52.Close()
        Form53.Close()

        Form14.Close()
        Form15.Close()
        Form16.Close()
    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" & vbLf & vbLf &
                        "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf &
                        "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf &
                        "　分数の符号の切替えは，「+-」でもできます。", "入力説明",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then kurikaito()
    End Sub
    '####正答計算
    Public Function countchar(ByVal ss As String, ByVal ssc As String) As Integer
        Dim s2 As String, s3 As Integer
        s2 = ss.Replace(ssc, "")
        s3 = ss.Length - s2.Length
        countchar = s3
    End Function

    ''' <summary>
    ''' Estimates drawn width in pixels: operators ×, ÷ and ＋ at 31, '-' and parentheses at 18,
    ''' half-width spaces at 15, full-width spaces at 40, other characters at 30, plus 7. Example:
    ''' "2×3" gives 2·30+31+7=98.
    ''' </summary>
    Public Function dotsu(ByVal sss As String) As Integer
        Dim t1 As Integer, t2 As Integer, t3 As Integer, enzan As Integer, kigou As Integer, hankaku As Integer
        t1 = countchar(sss, "×")
        t2 = countchar(sss, "÷")
        t3 = countchar(sss, "＋")
        enzan = t1 + t2 + t3
        t1 = countchar(sss, "-")
        t2 = countchar(sss, "(")
        t3 = countchar(sss, ")")
        kigou = t1 + t2 + t3
        t1 = countchar(sss, " ")
        hankaku = t1
        t2 = countchar(sss, "　")
        Dim zenkaku As Integer = t2
        t3 = sss.Length - enzan - kigou - hankaku - zenkaku
        Return t3 * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function

    '####正答計算終

    'ルート固定画面

    Public Function rutonaka2(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugo As Integer, ByVal sn As String) As Integer
        Dim sns, sn2 As String
        Dim ten As Object
        Dim iux As Integer
        If sn = "" Then
            Return 0
        End If
        If fugo = -1 Then
            sns = "(" & "-" & sn & ")"
            ten = -4
        Else
            sns = sn
            ten = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sns, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * sns.Length + 38 - 8 + ten, 6)
        g.DrawLine(rutopen, 38, 5, 27 * sns.Length + 20 + 38 + ten, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        iux = 38 + 27 * sns.Length + 11 + ten
        sn2 = sn
        Return iux
    End Function

    ''' <summary>
    ''' Draws √ssn, an optional superscript 2 when sisu&gt;1, and "×nsn" after it under one
    ''' overline. Example: ssn "3", nsn "5", sisu 2 gives sisux=22 and a return value of
    ''' 38+54+34+22+27=175. An empty nsn overrides sisux to -10 even when the exponent was drawn.
    ''' </summary>
    Public Function rutosoto(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim ns2 As String
        Dim xn As Integer
        Dim iux As Integer, sisux As Integer

        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            sisux = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            sisux = 0
        End If

        If nsn = "" Then
            ns2 = ""
            sisux = -10
        Else
            ns2 = "×" & nsn
        End If
        g.DrawString(ns2, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisux, 0)
        g.DrawLine(rutopen, 38, 5, 27 * ns2.Length + 82 + sisux + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        xn = 38 + 27 * ns2.Length + 34 + sisux + 27 * ssn.Length
        iux = xn
        Return iux
    End Function

    ''' <summary>
    ''' Puts "nsn×ssn" entirely under the radical with an optional 2 after it. Example: "2×3" with
    ''' sisu 1 draws the overline to 167 and returns 38+81+38=157. An empty nsn or ssn returns 0
    ''' without drawing.
    ''' </summary>
    Public Function rutosoto2(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim ns2 As String
        Dim xn As Integer
        Dim iux As Integer
        Dim sisux As Integer
        Dim kake As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        kake = 18
        ns2 = nsn & "×" & ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ns2, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            sisux = 7
            g.DrawString("2", fnsisu, Brushes.Black, ns2.Length * 27 + 20 + 38 + 7 + sisux, 6)
        Else
            sisux = 0
        End If
        g.DrawLine(rutopen, 38, 5, ns2.Length * 27 + 20 + 38 + 28 + sisux, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        xn = 38 + 27 * ns2.Length + 10 + kake + 10 + sisux
        iux = xn
        Return iux
    End Function

    ''' <summary>
    ''' Plain √sn with the overline sized at 27 px per character plus 20. It returns
    ''' 38+27·length+10, e.g. 102 for "48", and callers add this to their own x to place the next
    ''' symbol.
    ''' </summary>
    Public Function ruto(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn As String) As Integer
        Dim xn As Integer
        Dim iux As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        xn = 38 + 27 * sn.Length + 10
        iux = xn
        Return iux
    End Function

    ''' <summary>
    ''' Draws (√sn) or (-√sn), with a 30 px shift (yoko) for the minus sign, and the value of sisu
    ''' as an exponent after ")" when sisu&gt;1. Example: sn "5", fugoa -1, sisu 2 places the ")" at
    ''' 127 and the exponent at 150, and returns 160.
    ''' </summary>
    Public Function rutokakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal sn As String, ByVal sisu As Integer) As Integer
        Dim yoko As Integer
        Dim xn As Integer
        Dim iux As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(" & "-" & "√", fnbig, Brushes.Black, 0, 0)
            yoko = 30
        Else
            g.DrawString("(" & "√", fnbig, Brushes.Black, 0, 0)
            yoko = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + yoko, 0)
        g.DrawLine(rutopen, 58 + yoko, 5, 27 * sn.Length + 73 + yoko, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + yoko, 0)
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + yoko, 0)
            xn = 38 + 27 * sn.Length + 65 + yoko
        Else
            xn = 38 + 27 * sn.Length + 45 + yoko
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        iux = xn
        Return iux
    End Function

End Class
