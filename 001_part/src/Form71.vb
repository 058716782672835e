''' <summary>
''' Runs a drill of up to thirty problems. Each shows a fraction (a√p)/(b√q), and the learner types
''' its simplified form with a rational denominator. Button1_Click picks random values, builds the
''' expected numerator and denominator texts, draws the problem into rutovas through rutobun3 and
''' stamps it into the record sheet with monde. kurikaito then compares the typed text with those
''' strings, draws the answer beside the problem and calls reportmondai, which restamps the same
''' slot and advances monsu. Every ruto* helper draws into the scratch bitmap mgaa or mgbb, copies
''' it onto rutovas at the given point and returns the width used, so a caller can place the next
''' symbol.
''' </summary>
Public Class Form71
    ''' <summary>
    ''' uekai holds the entry mode: 2 for the fraction boxes, TextBox7 (numerator) over TextBox6
    ''' (denominator), and 3 for the single box TextBox5. monsu is the 1-based record slot of the
    ''' current problem, from which monsux (column) and monsuy (row) are derived.
    ''' </summary>
    Public fa1, ba1, fa2, ba2, monsu, monsux, monsuy, uekai As Integer
    ''' <summary>
    ''' kota1st and kota2st are the expected numerator and denominator texts built in Button1_Click
    ''' and compared verbatim with the typed answer in kurikaito; f1, b1, f2 and b2 are the
    ''' problem's values as text.
    ''' </summary>
    Public kotafugo, fugof, fugob, f1, b1, f2, b2, kota1st, kota2st, kotanaka As String
    Public fugofa, fugoba, kota1, kota2, kotafu, kotafugoa, fukai, yaku, yaku2, zenkai As Integer
    ''' <summary>
    ''' soto is the largest whole number taken out of √(fa2*ba2) and naka what stays under the root;
    ''' kotasoto and kotasita are the answer's coefficient and denominator after dividing by yaku2.
    ''' </summary>
    Public soto, naka, kotasoto, kotasita As Integer
    ''' <summary>
    ''' Accumulated record sheet shown in Form72, sized to its picture box; each problem fills a
    ''' 200×50 slot of it, columns 250 px apart and rows 50 px apart.
    ''' </summary>
    Public canvasall As New Bitmap(Form72.PictureBox1.Width, Form72.PictureBox1.Height)
    ''' <summary>
    ''' When True, monde and reportmondai bring Form72 up each time they stamp a slot.
    ''' </summary>
    Public kirokuhyouji As Boolean
    ''' <summary>
    ''' kurikaito returns at once while this is False, so a problem is graded at most once between
    ''' Button1_Click calls.
    ''' </summary>
    Public han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan is set once the problem is graded and kaisetu once its solution window is opened
    ''' from Button6; Button1_Click reads both and then clears them.
    ''' </summary>
    Public kaitohan, kaisetu As Boolean
    Public monpattern, sisu1, sisu2, maeato As Integer
    Public kotafugokai As Boolean
    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Problem canvas shown in PictureBox1; each drawing helper ends by copying its scratch bitmap
    ''' onto it through ggb.
    ''' </summary>
    Dim rutovas As New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Scratch bitmap for one-line items, 80 px high; helpers fill it white before drawing because
    ''' it is copied whole onto rutovas.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)
    Private g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Scratch bitmap for two-line fractions, 160 px high, with the numerator near y 0, the
    ''' denominator near y 55 and the bar at y 53.
    ''' </summary>
    Dim mgbb As New Bitmap(350, 160)
    Private gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As New System.Drawing.Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As New System.Drawing.Pen(Color.Black, 4)
    Dim fnt As New System.Drawing.Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Filled in Button1_Click with the first 25 primes at indices 2 to 26; indices 0 and 1 stay 0.
    ''' </summary>
    Dim sosu(26) As Integer
    ''' <summary>
    ''' One Random shared by the form, so successive problems come from a single sequence.
    ''' </summary>
    Dim rnd As New Random()
    Dim fatai As Integer


    ''' <summary>
    ''' uekai starts at 2 so that the closing bunseikirikae call advances it to 3 and the form opens
    ''' in single-box entry. Label15, the bar laid over typed radicands, starts at width 0 and is
    ''' therefore invisible.
    ''' </summary>
    Private Sub Form71_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        kirokuhyouji = True
        Button3.Text = "記録非表示"
        monsu = 1
        fukai = 1
        uekai = 2
        kotafugoa = 1
        Button1.Text = "問題表示"
        TextBox1.Hide()
        TextBox2.Hide()
        sspeed = 0
        kaitohan = False
        kaisetu = False
        kotafugokai = False
        Label15.Width = 0
        Label15.SendToBack()
        bunseikirikae()
    End Sub

    ''' <summary>
    ''' Hiding the record window leaves canvasall intact; showing it again reattaches canvasall, so
    ''' slots stamped while it was hidden appear.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form72.Hide()

        End If
        If kirokuhyouji = True Then
            Form72.Show()
            Form72.PictureBox1.Image = canvasall
        End If
    End Sub

    ''' <summary>
    ''' Draws n from 0 to hani-1 and maps it through the bands below to a number from 2 to 26, the
    ''' range of sosu's filled indices. Low results are much more likely: for hani 20, n 0–10 gives
    ''' 2 and n 11–19 gives 3. A hani above 104 returns 2 without drawing.
    ''' </summary>
    Function sosuform(hani As Integer) As Integer
        If hani > 104 Then
            Return 2 '素数の存在しない
        End If
        Dim n As Integer
        n = rnd.Next(0, hani)
        Select Case n
            Case 0 To 10
                fatai = 2
            Case 11 To 20
                fatai = 3
            Case 21 To 30
                fatai = 4
            Case 31 To 40
                fatai = 5
            Case 41 To 43
                fatai = 6
            Case 44 To 46
                fatai = 7
            Case 47 To 48
                fatai = 8
            Case 49 To 51
                fatai = 9
            Case 52 To 54
                fatai = 10
            Case 55 To 56
                fatai = 11
            Case 57 To 59
                fatai = 12
            Case 60 To 62
                fatai = 13
            Case 63 To 65
                fatai = 14
            Case 66 To 68
                fatai = 15
            Case 69 To 71
                fatai = 16
            Case 72 To 74
                fatai = 17
            Case 75 To 77
                fatai = 18
            Case 78 To 79
                fatai = 19
            Case 80 To 82
                fatai = 20
            Case 83 To 85
                fatai = 20
            Case 86 To 89
                fatai = 21
            Case 90 To 92
                fatai = 22
            Case 93 To 95
                fatai = 23
            Case 96 To 98
                fatai = 24
            Case 99 To 101
                fatai = 25
            Case 102 To 104
                fatai = 26
        End Select
        Return fatai
    End Function

    ''' <summary>
    ''' Starts the next problem. It settles the previous slot, generates (fa1√fa2)/(ba1√ba2),
    ''' computes the expected answer, draws the problem and resets the entry. Once thirty slots
    ''' (three columns of ten) are used, it opens Form74 and stops.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim nn As Integer
        Dim mojilength, rutostartx, rutostarty, dcol, dgyou As Integer
        ' A problem whose solution was viewed (kaisetu) but never graded (kaitohan) still keeps
        ' its slot on the sheet. monsu advances here, just as reportmondai would have advanced it
        ' after grading, before the limit below.
        If Not kaitohan And kaisetu Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
        If monsu > 30 Then
            Form74.Show()
            Form74.BringToFront()
            Exit Sub
        End If
        ' han is cleared by grading. Further Enter presses then move focus to Button1 instead of
        ' grading and counting the same problem again.
        han = True
        Button2.Show()
        ' Label6 counts problems shown. kurikaito divides by it for the percentage in Label10, so
        ' it is raised before any grading can happen.
        Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
        TextBox5.Text = ""
        Button1.Text = "次の問題"
        ' Button1 stays hidden until the problem is graded or its solution is shown; Button2 is
        ' the way to grade meanwhile.
        Button1.Hide()
        ' Closes any solution window still open from the previous problem.
        Form73.Close()
        fukai = 1 : uekai = 1
        kotafugo = ""
        kotafugoa = 1
        ' Refilled on every problem; only indices 2 to 16 are read below.
        sosu(2) = 2
        sosu(3) = 3
        sosu(4) = 5 : sosu(5) = 7 : sosu(6) = 11 : sosu(7) = 13 : sosu(8) = 17
        sosu(9) = 19 : sosu(10) = 23 : sosu(11) = 29 : sosu(12) = 31 : sosu(13) = 37
        sosu(14) = 41 : sosu(15) = 43 : sosu(16) = 47 : sosu(17) = 53 : sosu(18) = 59
        sosu(19) = 61 : sosu(20) = 67 : sosu(21) = 71 : sosu(22) = 73 : sosu(23) = 79
        sosu(24) = 83 : sosu(25) = 89 : sosu(26) = 97
        Dim random As New Random()
        PictureBox1.BringToFront()
        ggb.FillRectangle(Brushes.White, 0, 0, 594, 130)
        ' Coefficients are 1 to 9 and are divided by their largest common divisor, found by trial
        ' up to 10; since neither exceeds 9, that is their greatest common divisor. For example, 6
        ' and 4 become 3 and 2.
        fa1 = rnd.Next(1, 10) : ba1 = rnd.Next(1, 10)
        yaku = 1
        For xx = 1 To 10
            If fa1 Mod xx = 0 And ba1 Mod xx = 0 Then yaku = xx
        Next : fa1 = fa1 / yaku : ba1 = ba1 / yaku
        ' Radicands are primes from sosu(2) to sosu(7), that is 2 to 13. Equal primes would
        ' cancel, so then the numerator radicand becomes 1 and the denominator gets a new prime
        ' from 2 to 47.
        fa2 = sosu(rnd.Next(2, 8)) : ba2 = sosu(rnd.Next(2, 8))
        If fa2 = ba2 Then
            fa2 = 1
            ba2 = sosu(rnd.Next(2, 17))
        End If
        f1 = fa1.ToString : f2 = fa2.ToString : b1 = ba1.ToString : b2 = ba2.ToString

        ' soto becomes the largest m up to 41 with m² dividing fa2*ba2, so √(fa2*ba2) = soto√naka.
        ' Two different primes, or 1 and a prime, have a product with no square factor, so with
        ' these inputs soto stays 1.
        soto = 1
        For m = 1 To 41
            If (fa2 * ba2) Mod m ^ 2 = 0 Then soto = m
        Next
        naka = (fa2 * ba2) / soto / soto
        ' The answer is fa1√fa2/(ba1√ba2) = fa1·soto√naka/(ba1·ba2), and yaku2 is the largest
        ' common divisor (tried up to 400) of that coefficient and denominator. For example,
        ' 2√5/(3√3) gives 2√15/9, so kota1st is "2√15" and kota2st is "9".
        yaku2 = 1
        For m = 1 To 400
            If soto * fa1 Mod m = 0 And ba1 * ba2 Mod m = 0 Then yaku2 = m
        Next
        kotasita = (ba1 * ba2) / yaku2
        kotasoto = (fa1 * soto) / yaku2
        kotanaka = naka.ToString
        ' When nothing stays under the root the answer is rational. A coefficient of 1 is left
        ' out, so the expected text is "√15" and not "1√15".
        If naka = 1 Then
            kota1st = kotasoto.ToString
            kota2st = kotasita.ToString
        Else
            If kotasoto = 1 Then
                kota1st = "√" & kotanaka
            Else
                kota1st = kotasoto.ToString & "√" & kotanaka
            End If
            kota2st = kotasita.ToString
        End If
        If fa2 = ba2 Then
            yaku = 1
            For xxx = 1 To 11
                If fa1 Mod xxx = 0 And ba1 Mod xxx = 0 Then yaku = xxx
            Next
            kota1st = (fa1 / yaku).ToString
            kota2st = (ba1 / yaku).ToString
        End If

        '問題の式
        mojilength = 200
        ' The problem fraction is placed at x 200, y 15, because mojilength and rutostartx are
        ' passed as itix and itiy. "=" goes 20 px past the width rutobun3 returns: for 2√5 over
        ' 3√3 that width is 112, so "=" lands at x 332.
        rutostartx = 15 : rutostarty = 15
        nn = rutobun3(mojilength, rutostartx, f1, b1, f2, b2)
        ggb.DrawString("=", fnbig, Brushes.Black, nn + 20 + mojilength, 40)
        PictureBox1.Image = rutovas

        '答え
        kota2 = 1
        ' Whatever mode was active before, each new problem ends up in fraction entry (uekai 2)
        ' with the boxes emptied and TextBox6 focused.
        kotafu = 1
        TextBox1.Text = dcol : TextBox2.Text = dgyou
        uekai = 3
        fukai = 1
        PictureBox2.BringToFront()
        TextBox5.BringToFront()
        TextBox5.Focus()
        TextBox5.Focus()
        uekai = 2 : fukai = 1
        TextBox6.Text = "" : TextBox7.Text = ""
        PictureBox2.BringToFront()
        Label2.BringToFront()
        TextBox6.BringToFront()
        TextBox7.BringToFront()
        Button5.Text = "切替"
        TextBox6.Focus()
        ' The prompt panel replaces the previous verdict, then monde stamps the unanswered problem
        ' into slot monsu. reportmondai later overwrites that same slot with the graded image,
        ' because monsu has not advanced in between.
        kaitomae()
        monde()
        Me.BringToFront()
        If Not kaitohan And kaisetu Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
    End Sub

    ''' <summary>
    ''' Lets only digits and Backspace into the denominator box. The numpad / * + - keys handled in
    ''' KeyDown are rejected here, so they never appear as text.
    ''' </summary>
    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
            If e.KeyChar <> ControlChars.Back Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter for the numerator box. When R is pressed, TextBox7_KeyDown appends √,
    ''' and this filter then drops the letter itself.
    ''' </summary>
    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress
        If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
            If e.KeyChar <> ControlChars.Back Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each panel routine makes a new bitmap for PictureBox3 and disposes only its Graphics and
    ''' Font; the bitmap is handed to the picture box. This one shows the entry prompt.
    ''' </summary>
    Public Sub kaitomae()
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
    ''' <summary>
    ''' Correct-answer panel, drawn by kurikaito when the typed text matches.
    ''' </summary>
    Public Sub kaitogosei()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim fn As New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", fn, Brushes.Violet, 16, 36)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = canvas
    End Sub
    ''' <summary>
    ''' Wrong-answer panel; filling a rectangle over the ellipse leaves a rounded box.
    ''' </summary>
    Public Sub kaitogomati()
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
    ''' <summary>
    ''' Panel shown by Button6 once the solution has been opened, pointing the learner on to the
    ''' next problem.
    ''' </summary>
    Public Sub tokikata()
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
    ''' Stamps PictureBox1's current image, scaled to 200×50, into slot monsu of canvasall. The row
    ''' is monsu Mod 10 with 0 read as 10, and the column is the ceiling of monsu/10. So monsu 13
    ''' goes to column 2, row 3 at (250, 100), and monsu 10 goes to column 1, row 10 at (0, 450).
    ''' </summary>
    Public Sub monde()
        If kirokuhyouji = True Then
            Form72.Show()
        End If
        monsuy = monsu Mod 10
        If monsuy = 0 Then monsuy = 10
        monsux = Math.Ceiling(monsu / 10)
        Dim mpp As Bitmap
        ' Copies are drawn rather than the live images, since Form72's image is normally canvasall
        ' itself, the bitmap being drawn on.
        mpp = New Bitmap(PictureBox1.Image)
        Dim gc As Graphics = Graphics.FromImage(canvasall)
        gc.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' The current record image is first drawn back over the whole sheet, so what Form72 shows
        ' stays under the new slot.
        If Form72.PictureBox1.Image IsNot Nothing Then
            Dim mpb As Bitmap
            mpb = New Bitmap(Form72.PictureBox1.Image)
            gc.DrawImage(mpb, 0, 0, Form72.PictureBox1.Width, Form72.PictureBox1.Height)
            mpb.Dispose()
        End If
        gc.DrawImage(mpp, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        gc.Dispose()
        mpp.Dispose()
        Form72.PictureBox1.Image = canvasall
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        bunseikirikae()
    End Sub

    ''' <summary>
    ''' Same slot stamping as monde, called after grading so that the slot shows the problem with
    ''' the typed answer. It then advances monsu, which is what moves the next problem to a new
    ''' slot.
    ''' </summary>
    Public Sub reportmondai()
        If kirokuhyouji = True Then
            Form72.Show()
        End If
        monsuy = monsu Mod 10
        If monsuy = 0 Then monsuy = 10
        monsux = Math.Ceiling(monsu / 10)
        Dim mpp As Bitmap
        mpp = New Bitmap(PictureBox1.Image)
        Dim gc As Graphics = Graphics.FromImage(canvasall)
        gc.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        If Form72.PictureBox1.Image IsNot Nothing Then
            Dim mpb As Bitmap
            mpb = New Bitmap(Form72.PictureBox1.Image)
            gc.DrawImage(mpb, 0, 0, Form72.PictureBox1.Width, Form72.PictureBox1.Height)
            mpb.Dispose()
        End If
        gc.DrawImage(mpp, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        gc.Dispose()
        mpp.Dispose()
        Form72.PictureBox1.Image = canvasall
        monsu += 1
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    ''' <summary>
    ''' Gives up on the problem: Button1 becomes available, grading is hidden and the prompt panel
    ''' changes. If no problem image exists yet, it stops before opening Form73 and leaves kaisetu
    ''' unset.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        tokikata()
        If PictureBox1.Image Is Nothing Then Exit Sub
        Form73.Show()
        kaisetu = True
        Form73.Focus()
    End Sub

    ''' <summary>
    ''' Grades the typed answer against kota1st and kota2st and updates the right and wrong
    ''' counters. It then draws the typed answer to the right of the problem on a copy of
    ''' PictureBox1's image and records it with reportmondai. An empty entry restores Button2 and
    ''' returns without counting or drawing anything.
    ''' </summary>
    Public Sub kurikaito()
        If han = False Then Exit Sub
        Button2.Hide()
        Button1.Show()
        Dim kmanswer As New Bitmap(PictureBox1.Image)
        Dim gg As Graphics = Graphics.FromImage(kmanswer)
        Dim xxp As Integer
        Dim dcol As Integer
        If uekai = 3 Then
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                gg.Dispose()
                kmanswer.Dispose()
                Exit Sub
            End If
            ' This is a plain string comparison. The answer must be fully reduced, with no spaces,
            ' and written in the same "2√15" form. A fraction's numerator alone is not the answer.
            If kota1st = TextBox5.Text And kota2st = "1" Then
                ' The verdict colour fills the answer image from x 450 onward, behind where the
                ' typed answer is drawn further down.
                gg.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gg.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked = True Then
                    Form73.Show()
                    Form73.Focus()
                End If
            End If
        End If
        If uekai = 2 Then
            If TextBox6.Text = "" Or TextBox7.Text = "" Then
                Button1.Hide()
                Button2.Show()
                gg.Dispose()
                kmanswer.Dispose()
                Exit Sub
            End If
            ' TextBox7 is compared with the numerator and TextBox6 with the denominator. A typed
            ' denominator of 1 never passes here; that case is graded only in single-box mode,
            ' against kota2st "1".
            If kota1st = TextBox7.Text And kota2st = TextBox6.Text And TextBox6.Text <> "1" Then
                gg.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gg.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                If CheckBox1.Checked = True Then
                    Form73.Show()
                    Form73.Focus()
                End If
            End If
        End If
        han = False
        ' Percentage correct is Label8×100/Label6 in floating point, so 7 right of 9 shows 77.777…
        ' in full.
        Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString
        If uekai = 3 Then
            ' Each character is counted as 29 px wide from x 450, and dcol is where the text after
            ' √ starts. For "2√15", xxp is 1 and dcol is 514, so a bar of 2×29+15 = 73 px is drawn
            ' over "15" from 514 to 587.
            xxp = TextBox5.Text.IndexOf("√")
            dcol = (xxp * 29) + 490 - 5
            If xxp = -1 Then
                gg.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                Dim bbb As String
                bbb = TextBox5.Text.Substring(0, xxp + 1)
                Dim ccc As String
                ccc = TextBox5.Text.Substring(xxp + 1)
                Dim itic As Integer
                itic = ccc.Length * 29 + 15
                gg.DrawString(bbb, fnt, Brushes.Black, 450, 40)
                gg.DrawLine(rutopen, dcol, 45, dcol + itic, 45)
                gg.DrawString(ccc, fnt, Brushes.Black, dcol, 40)
            End If
        End If
        If uekai = 2 Then
            ' The numerator goes at y 10, the denominator at y 70 and the bar at y 68. With no √,
            ' xxp is -1 and dcol is 456, and the bar spans the longer text; each line is shifted
            ' by half the leftover width. For 2 over 9, itib is 39, the bar runs from 450 to 503
            ' and dnum is 5.5, stored as 6.
            xxp = TextBox7.Text.IndexOf("√")
            dcol = (xxp * 29) + 490 - 5
            If xxp = -1 Then
                Dim itib As Integer
                If TextBox6.Text.Length > TextBox7.Text.Length Then itib = TextBox6.Text.Length * 29 + 10 Else itib = TextBox7.Text.Length * 29 + 10
                gg.DrawLine(rutopen, 450, 68, dcol + itib + 8, 68)
                Dim dnum As Integer
                dnum = (dcol + itib - 455 - TextBox7.Text.Length * 29) / 2
                gg.DrawString(TextBox7.Text, fnt, Brushes.Black, 450 + dnum, 10)
                dnum = (dcol + itib - 455 - TextBox6.Text.Length * 29) / 2
                gg.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + dnum, 70)
            Else
                ' With √ in the numerator, the root is drawn as in the single box but higher, and
                ' the denominator is centred under it. For "2√15" over "9", dnum is
                ' (514+73−455−29)/2 = 51.5, stored as 52.
                Dim bbb As String
                bbb = TextBox7.Text.Substring(0, xxp + 1)
                Dim ccc As String
                ccc = TextBox7.Text.Substring(xxp + 1)
                Dim itic As Integer
                itic = ccc.Length * 29 + 15
                gg.DrawString(bbb, fnt, Brushes.Black, 450, 10)
                gg.DrawLine(rutopen, dcol, 15, dcol + itic, 15)
                gg.DrawString(ccc, fnt, Brushes.Black, dcol, 10)
                gg.DrawLine(rutopen, 450, 68, dcol + itic + 5, 68)
                Dim dnum As Integer
                dnum = (dcol + itic - 455 - TextBox6.Text.Length * 29) / 2
                gg.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + dnum, 70)
            End If
        End If
        gg.Dispose()
        ' The graded copy shown here is the image reportmondai then stamps into the record slot.
        PictureBox1.Image = kmanswer
        PictureBox1.BringToFront()
        kaitohan = True
        reportmondai()
    End Sub

    ''' <summary>
    ''' R appends √ and moves the caret to the end, and TextBox5_KeyPress then drops the letter.
    ''' Label15 becomes a 4 px bar placed 29 px per character right of x 500 and shrinking as the
    ''' text grows: after "2√" it starts at 558 and is 107 px wide. Numpad / switches to fraction
    ''' mode.
    ''' </summary>
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If
        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text & "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 165 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + TextBox5.Text.Length * 29
            Label15.BringToFront()
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
            TextBox6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Once the √ is deleted, the bar is collapsed to width 0 and sent behind the other controls.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If TextBox7.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' On-screen √ key. It appends √ to the box the current mode uses, TextBox5 in mode 3 or the
    ''' numerator TextBox7 in mode 2, and lays Label15 over it, at top 137 or 105 to match that box.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If uekai = 3 Then
            TextBox5.Focus()
            TextBox5.Text = TextBox5.Text & "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 165 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + TextBox5.Text.Length * 29
            Label15.BringToFront()
        End If
        If uekai = 2 Then
            TextBox7.Focus()
            TextBox7.Text = TextBox7.Text & "√"
            TextBox7.Select(TextBox7.Text.Length, 0)
            Label15.Width = 165 - TextBox7.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 105
            Label15.Left = 500 + TextBox7.Text.Length * 29
            Label15.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Numpad keys drive the fraction entry: / switches mode and * jumps to the numerator. +
    ''' alternates kotafugo between "+" and "" on successive presses through kotafugokai, and - sets
    ''' it to "-" with kotafugoa -1. Both + and - force uekai to 2.
    ''' </summary>
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
        End If
        If e.KeyCode = Keys.Multiply Then
            TextBox7.Focus()
        End If
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai = True Then
                kotafugo = "+" : kotafugoa = 1 : fukai = 3 : kotafugokai = False
            Else
                kotafugo = "" : kotafugoa = 1 : fukai = 1 : kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-" : kotafugoa = -1 : fukai = 2
        End If
    End Sub

    ''' <summary>
    ''' Mirror of TextBox6_KeyDown for the numerator, with * jumping back to the denominator. R adds
    ''' √ as in TextBox5, with the bar placed at top 105.
    ''' </summary>
    Private Sub TextBox7_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
        End If
        If e.KeyCode = Keys.Multiply Then
            TextBox6.Focus()
        End If
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai = True Then
                kotafugo = "+" : kotafugoa = 1 : fukai = 3 : kotafugokai = False
            Else
                kotafugo = "" : kotafugoa = 1 : fukai = 1 : kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-" : kotafugoa = -1 : fukai = 2
        End If
        If e.KeyCode = Keys.R Then
            TextBox7.Text = TextBox7.Text & "√"
            TextBox7.Select(TextBox7.Text.Length, 0)
            Label15.Width = 165 - TextBox7.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 105
            Label15.Left = 500 + TextBox7.Text.Length * 29
            Label15.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' The single box also admits "-" and "." besides digits and Backspace; √ is added through the
    ''' R key or Button7 rather than typed.
    ''' </summary>
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
            If e.KeyChar <> ControlChars.Back Then
                If e.KeyChar <> "-"c Then
                    If e.KeyChar <> "."c Then
                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Alternates uekai between 2 and 3, since 3+1 wraps to 2, and clears all three boxes either
    ''' way, so a half-typed answer is lost on switching. Mode 2 raises the fraction boxes and
    ''' focuses the denominator; mode 3 raises TextBox5 and focuses it.
    ''' </summary>
    Public Sub bunseikirikae()
        uekai = uekai + 1
        If uekai > 3 Then uekai = 2
        If uekai = 2 Then
            PictureBox2.BringToFront()
            TextBox5.Text = ""
            TextBox6.Text = ""
            TextBox7.Text = ""
            Label2.BringToFront()
            TextBox6.BringToFront()
            TextBox7.BringToFront()
            TextBox6.Focus()
            Button5.Text = "切替"
        End If
        If uekai = 3 Then
            TextBox5.Text = ""
            TextBox6.Text = ""
            TextBox7.Text = ""
            PictureBox2.BringToFront()
            TextBox5.BringToFront()
            Button5.Text = "分数"
            TextBox5.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Closing this form also closes Form72, Form73 and the other forms listed.
    ''' </summary>
    Private Sub Form71_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form72.Close()
        Form73.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
        Form17.Close()
        Form64.Close()
    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" & vbLf & vbLf & "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf & "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf & "　分数の符号の切替えは，「+-」でもできます。", "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Enter on the focused Button1 calls kurikaito, which returns at once unless han is still
    ''' True.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            kurikaito()
        End If
    End Sub


    ''' <summary>
    ''' Counts occurrences by how much shorter the text gets when ssc is removed. This equals the
    ''' count only for a one-character ssc, as in every call from dotsu: "2×3×4" with "×" gives 5 −
    ''' 3 = 2.
    ''' </summary>
    Function countchar(ss As String, ssc As String) As Integer
        Dim ct As String
        Dim num As Integer
        ct = ss.Replace(ssc, "")
        num = ss.Length - ct.Length
        countchar = num
        Return countchar
    End Function

    '文字の長さ
    Function dotsu(sss As String) As Integer
        Dim enzan, kigou, hankaku, mozisu As Integer
        Dim zenkaku As Integer
        Dim ndotsu As Integer
        Dim kakeru, waru, plus, minus, kakko1, kakko2 As Integer

        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        enzan = kakeru + waru + plus

        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        kigou = minus + kakko1 + kakko2

        hankaku = countchar(sss, " ")

        zenkaku = countchar(sss, "　")

        mozisu = sss.Length - enzan - kigou - hankaku - zenkaku

        ndotsu = mozisu * 30 + (enzan * 31) + (kigou * 18) + (hankaku * 15) + (zenkaku * 40)
        dotsu = ndotsu + 7
        Return dotsu
    End Function

    '1√nを書く
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim itib As Integer
        '符号つき整数の変換
        If sn = "" Then
            rutonaka2 = 0
            Exit Function
        End If
        Dim ytemp1 As String
        Dim ysa As Object
        If fugo = -1 Then
            ytemp1 = "(-" & sn & ")"
            ysa = -4
        Else
            ytemp1 = sn
            ysa = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ytemp1, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, (27 * ytemp1.Length) + 38 - 8 + ysa, 6)
        g.DrawLine(rutopen, 38, 5, (27 * ytemp1.Length) + 20 + 38 + ysa, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itib = 38 + (27 * ytemp1.Length) + 11 + ysa
        Return itib
    End Function

    '分数(繁分数)
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        If usn = "" Or ssn = "" Then
            rutobun2 = 0
            Exit Function
        End If
        Dim itib1, itib2 As Integer
        Dim mnagasa As String
        If usn.Length > ssn.Length Then mnagasa = usn Else mnagasa = ssn
        itib2 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, (27 * usn.Length) + 20 + 38, 5)
            '分母
            gb.DrawString("√", fnbig, Brushes.Black, itib2, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + itib2, 56)
            gb.DrawLine(rutopen, 38 + itib2, 60, (27 * ssn.Length) + 20 + 38 + itib2, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, itib2, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + itib2, 1)
            gb.DrawLine(rutopen, 38 + itib2, 5, (27 * usn.Length) + 20 + 38 + itib2, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, (27 * mnagasa.Length) + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        itib1 = 38 + (27 * mnagasa.Length) + 20
        Return itib1
    End Function

    ''' <summary>
    ''' Draws √ with ssn, an optional superscript 2 when sisu &gt; 1, and then "×nsn" under one
    ''' overline. An empty nsn drops the × part and pulls the overline back 10 px; an empty ssn
    ''' draws nothing. For ssn "3", nsn "5" and sisu 2, the overline ends at 185 and 175 is
    ''' returned.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim itib As Integer
        Dim itic As Integer
        If ssn = "" Then
            rutosoto = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            itic = 22
            g.DrawString("2", fnsisu, Brushes.Black, (27 * ssn.Length) + 38 + 7, 6)
        Else
            itic = 0
        End If
        Dim kanma As String
        If nsn = "" Then
            kanma = ""
            itic = -10
        Else
            kanma = "×" & nsn
        End If
        g.DrawString(kanma, fnbig, Brushes.Black, (27 * ssn.Length) + 38 + itic, 0)
        g.DrawLine(rutopen, 38, 5, (27 * kanma.Length) + 82 + itic + (27 * ssn.Length), 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itib = 38 + (27 * kanma.Length) + 34 + itic + (27 * ssn.Length)
        Return itib
    End Function

    ''' <summary>
    ''' Draws √(nsn×ssn) as one radicand, with a superscript 2 at its end when sisu &gt; 1; both
    ''' texts are required, or 0 is returned without drawing. The width is 38 + 27 per character +
    ''' 38, plus 7 when the 2 is shown.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim itib, itic As Integer
        If nsn = "" Or ssn = "" Then
            rutosoto2 = 0
            Exit Function
        End If
        Dim snssn As String
        snssn = nsn & "×" & ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(snssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            itic = 7
            g.DrawString("2", fnsisu, Brushes.Black, (27 * snssn.Length) + 20 + 38 + 7 + itic, 6)
        Else
            itic = 0
        End If
        g.DrawLine(rutopen, 38, 5, (27 * snssn.Length) + 20 + 38 + 28 + itic, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itib = 38 + (27 * snssn.Length) + 10 + 18 + 10 + itic
        Return itib
    End Function

    'ルート
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        Dim itib As Integer
        If sn = "" Then
            ruto = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, (27 * sn.Length) + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itib = 38 + (27 * sn.Length) + 10
        Return itib
    End Function

    ''' <summary>
    ''' Draws (√sn), or for fugoa -1 (-√sn) with the content shifted 30 px right. Above 1, the
    ''' exponent sisu is drawn as a superscript and the returned width grows by 20.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        Dim itib, ichix As Integer
        If sn = "" Then
            rutokakko = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        'ルート（)
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            ichix = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            ichix = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + ichix, 0)
        g.DrawLine(rutopen, 58 + ichix, 5, (27 * sn.Length) + 73 + ichix, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + (27 * sn.Length) + 32 + ichix, 0)
        '1より大きい
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + (27 * sn.Length) + 55 + ichix, 0)
            itib = 38 + (27 * sn.Length) + 65 + ichix
        Else
            itib = 38 + (27 * sn.Length) + 45 + ichix
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        Return itib
    End Function

    '分数
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim itib, itib2 As Integer
        Dim mnagasa As String
        If usn.Length > ssn.Length Then mnagasa = usn Else mnagasa = ssn
        If ssn = "" And usn = "" Then
            rutobun = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, (27 * mnagasa.Length) + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, (27 * mnagasa.Length) + 20 + 35, 54)
        itib2 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + itib2, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + itib2, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        itib = 38 + (27 * mnagasa.Length) + 15
        Return itib
    End Function

    '分数付き（　）
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim itib, itib2, itibc As Integer
        Dim mnagasa As String
        If usn.Length > ssn.Length Then mnagasa = usn Else mnagasa = ssn
        If ssn = "" And usn = "" Then
            rutobunkakko = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        'ルート（)
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            itibc = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            itibc = -2
        End If
        itib = 38 + (27 * mnagasa.Length) + 17 + 20 + itibc
        g.DrawString(")", fnbig, Brushes.Black, itib, 0)
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 56 + itibc, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + itibc, 5, (27 * mnagasa.Length) + 78 + itibc, 5)
        gb.DrawLine(rutopen, 60 + itibc, 54, (27 * mnagasa.Length) + 75 + itibc, 54)
        itib2 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + itibc, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + itib2 + itibc, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + itib2 + itibc, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + itibc, 50)
        End If
        '1より大きい
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + (27 * mnagasa.Length) + 55 + itibc, 0)
            itib = 38 + (27 * mnagasa.Length) + 60 + itibc
        Else
            itib = 38 + (27 * mnagasa.Length) + 53 + itibc
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        Return itib
    End Function

    ''' <summary>
    ''' Draws the problem fraction (musn√usn)/(mssn√ssn) into mgbb and onto rutovas, returning 38 +
    ''' 27 per character of the longer line + 20. Coefficients and radicands of 1 are dropped first,
    ''' except that 1 with √1 stays as a plain 1.
    ''' </summary>
    Function rutobun3(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer

        '分子に1だけあるとき消す
        If musn = "1" Then
            If usn = "1" Then '分母の1も消す
                musn = "1" : usn = ""
            Else
                musn = ""
            End If
        Else
            If usn = "1" Then
                usn = ""
            End If
        End If
        '分母の１を消す
        If mssn = "1" Then
            If ssn = "1" Then
                mssn = "1" : ssn = ""
            Else
                mssn = ""
            End If
        Else
            If ssn = "1" Then
                ssn = ""
            End If
        End If

        Dim itib1, itib2 As Integer
        Dim mnagasa As String
        Dim itix2 As Integer
        If (usn.Length + musn.Length) > (ssn.Length + mssn.Length) Then mnagasa = usn & musn Else mnagasa = ssn & mssn
        itib2 = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' The line with more characters starts at x 0, and the other is moved right by itib2. A
        ' line with no root is centred over 27×length+63 instead. For example, numerator "3" over
        ' "2√7" is drawn at (54+63−27)/2 = 45.
        If (usn.Length + musn.Length) > (ssn.Length + mssn.Length) Then
            '分子文字数中央
            If usn = "" Then
                itix2 = (27 * mnagasa.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itix2, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
                gb.DrawString("√", fnbig, Brushes.Black, (musn.Length * 27), 0)
                gb.DrawString(usn, fnbig, Brushes.Black, (musn.Length * 27) + 38, 1)
                gb.DrawLine(rutopen, 38 + (musn.Length * 27), 5, (27 * usn.Length) + 20 + 38 + (musn.Length * 27), 5)
            End If
            '分母
            If ssn = "" Then
                itix2 = (27 * mnagasa.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itix2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, itib2, 55)
                gb.DrawString("√", fnbig, Brushes.Black, itib2 + (mssn.Length * 27), 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + itib2 + (mssn.Length * 27), 56)
                gb.DrawLine(rutopen, 38 + itib2 + (mssn.Length * 27), 60, (27 * ssn.Length) + 20 + 38 + itib2 + (mssn.Length * 27), 60)
            End If
        Else
            '分子
            If usn = "" Then
                itix2 = (27 * mnagasa.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itix2, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, itib2, 0)
                gb.DrawString("√", fnbig, Brushes.Black, itib2 + (musn.Length * 27), 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + itib2 + (musn.Length * 27), 1)
                gb.DrawLine(rutopen, 38 + itib2 + (musn.Length * 27), 5, (27 * usn.Length) + 20 + 38 + itib2 + (musn.Length * 27), 5)
            End If
            '分母
            If ssn = "" Then
                itix2 = (27 * mnagasa.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itix2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
                gb.DrawString("√", fnbig, Brushes.Black, (mssn.Length * 27), 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + (mssn.Length * 27), 56)
                gb.DrawLine(rutopen, 38 + (mssn.Length * 27), 60, (27 * ssn.Length) + 20 + 38 + (mssn.Length * 27), 60)
            End If
        End If
        ' The fraction bar at y 53 runs from x 5 to 27 per character of the longer line + 68, a
        ' little past that line's end.
        gb.DrawLine(rutopen, 5, 53, (27 * mnagasa.Length) + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        itib1 = 38 + (27 * mnagasa.Length) + 20
        Return itib1
    End Function


End Class
