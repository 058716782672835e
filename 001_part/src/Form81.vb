''' <summary>
''' Generates, displays and grades drill problems of the form a√p ÷ b√q, where a and b run from 1 to
''' 9 and p and q are small primes; the answer must be typed in rationalized, reduced form.
''' Button1_Click makes each problem and its expected strings kota1st and kota2st, draws it into
''' rutovas with the ruto helpers and records it via monde. kurikaito grades the typed answer once,
''' stamps it on a copy of the image and calls reportmondai, which overwrites that cell and advances
''' monsu. The flags han, kaitohan and kaisetu link these handlers for one problem, and uekai picks
''' fraction (2) or whole-number (3) input.
''' </summary>
Public Class Form81
    ''' <summary>
    ''' monsu is the number of the current record cell, from 1 to 30, and monsux and monsuy are its
    ''' column and row. uekai is the input mode: 2 for fraction and 3 for whole number.
    ''' </summary>
    Public fa1, ba1, fa2, ba2, monsu, monsux, monsuy, uekai As Integer
    ''' <summary>
    ''' kota1st and kota2st hold the expected numerator and denominator as text, and kurikaito
    ''' compares them character for character with the answer boxes.
    ''' </summary>
    Public kotafugo, fugof, fugob, f1, b1, f2, b2, kota1st, kota2st, kotanaka As String
    Public fugofa, fugoba, kota1, kota2, kotafu, kotafugoa As Integer
    ''' <summary>
    ''' yaku is the common factor of the two coefficients and soto is the largest integer whose
    ''' square divides fa2*ba2. naka is what stays under the root, and yaku2 is the common factor
    ''' that reduces the answer.
    ''' </summary>
    Public fukai, yaku, yaku2, zenkai, soto, naka, kotasoto, kotasita As Integer
    ''' <summary>
    ''' The record sheet is sized to Form82.PictureBox1 when this form is built, so that form is
    ''' created at this point. monde and reportmondai paste each problem into a 200×50 slot on a
    ''' 250×50 grid that holds ten rows per column.
    ''' </summary>
    Public canvasall As New Bitmap(Form82.PictureBox1.Width, Form82.PictureBox1.Height)
    ''' <summary>
    ''' han is True while the current problem may still be graded, and kurikaito clears it after one
    ''' grading.
    ''' </summary>
    Public kirokuhyouji, han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan is set once the problem is graded, and kaisetu is set when Button6 opens the
    ''' solution. Button1_Click uses both to tell whether the problem's record cell was left
    ''' unfilled.
    ''' </summary>
    Public kaitohan, kaisetu As Boolean
    Public monpattern, sisu1, sisu2 As Integer

    Public maeato As Integer
    Public kotafugokai As Boolean
    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' rutovas holds the problem image shown in PictureBox1, and every ruto helper composites onto
    ''' it through ggb.
    ''' </summary>
    Private rutovas As New Bitmap(631, 130)
    Private ggb As Graphics = Graphics.FromImage(rutovas)

    ''' <summary>
    ''' mgaa (one line) and mgbb (two lines) are scratch bitmaps shared by all the helpers. Each
    ''' helper clears or fully overdraws the one it uses before drawing, so nothing carries over
    ''' from one call to the next.
    ''' </summary>
    Private mgaa As New Bitmap(350, 80)
    Private g As Graphics = Graphics.FromImage(mgaa)
    Private mgbb As New Bitmap(350, 160)
    Private gb As Graphics = Graphics.FromImage(mgbb)

    Private fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Private fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' This 4-pixel pen draws every vinculum and fraction bar.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)
    Private fnt As New Font("ＭＳ Ｐゴシック", 40)
    Private fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Button1_Click fills indices 2 to 26 with the primes 2 to 97, and indices 0 and 1 stay 0.
    ''' </summary>
    Private sosu(26) As Integer
    Private rnd As New System.Random()
    Private fatai As Integer

    ''' <summary>
    ''' uekai is set to 2 so that bunseikirikae at the end advances it to 3. The form therefore
    ''' starts in whole-number mode, with Button5 offering the switch to fractions.
    ''' </summary>
    Private Sub Form81_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
        ' Label15 is a 4-pixel bar that stands in for the vinculum over a radicand being typed. A
        ' width of zero keeps it hidden until a √ is entered.
        Label15.Width = 0
        Label15.SendToBack()
        bunseikirikae()
    End Sub

    ''' <summary>
    ''' Toggles the record window. canvasall keeps receiving cells while the window is hidden,
    ''' because monde and reportmondai draw into it whatever kirokuhyouji says, so showing the
    ''' window again only needs to reassign it.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form82.Hide()
        End If
        If kirokuhyouji = True Then
            Form82.Show()
            Form82.PictureBox1.Image = canvasall
        End If

    End Sub
    ''' <summary>
    ''' Picks a weighted random value from 2 to 26. Any hani above 104 returns 2 without drawing a
    ''' number; otherwise no is uniform over 0..hani-1. Slices of unequal width favour small values:
    ''' with hani 104, the value 2 covers 0..10 (11 chances in 104), 8 covers only 47..48, and 20
    ''' takes both 80..82 and 83..85. A smaller hani cuts off the higher values, hani 0 always gives
    ''' 2, and a negative hani makes rnd.Next throw. The result is also kept in fatai.
    ''' </summary>
    Public Function sosuform(ByVal hani As Integer) As Integer
        If hani > 104 Then
            Return 2
        End If
        Dim no As Integer
        no = rnd.Next(0, hani)
        Select Case no
            Case 0 To 10
                fatai = 2
                Return fatai
            Case 11 To 20
                fatai = 3
                Return fatai
            Case 21 To 30
                fatai = 4
                Return fatai
            Case 31 To 40
                fatai = 5
                Return fatai
            Case 41 To 43
                fatai = 6
                Return fatai
            Case 44 To 46
                fatai = 7
                Return fatai
            Case 47 To 48
                fatai = 8
                Return fatai
            Case 49 To 51
                fatai = 9
                Return fatai
            Case 52 To 54
                fatai = 10
                Return fatai
            Case 55 To 56
                fatai = 11
                Return fatai
            Case 57 To 59
                fatai = 12
                Return fatai
            Case 60 To 62
                fatai = 13
                Return fatai
            Case 63 To 65
                fatai = 14
                Return fatai
            Case 66 To 68
                fatai = 15
                Return fatai
            Case 69 To 71
                fatai = 16
                Return fatai
            Case 72 To 74
                fatai = 17
                Return fatai
            Case 75 To 77
                fatai = 18
                Return fatai
            Case 78 To 79
                fatai = 19
                Return fatai
            Case 80 To 82
                fatai = 20
                Return fatai
            Case 83 To 85
                fatai = 20
                Return fatai
            Case 86 To 89
                fatai = 21
                Return fatai
            Case 90 To 92
                fatai = 22
                Return fatai
            Case 93 To 95
                fatai = 23
                Return fatai
            Case 96 To 98
                fatai = 24
                Return fatai
            Case 99 To 101
                fatai = 25
                Return fatai
            Case 102 To 104
                fatai = 26
                Return fatai
            Case Else
                Return fatai
        End Select
    End Function

    ''' <summary>
    ''' Starts the next problem. It settles the previous cell, stops after 30 problems and resets
    ''' per-problem state, then picks the operands, derives the expected answer, draws the problem
    ''' and records it. Label6 must hold integer text, because it is parsed and incremented.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A problem whose solution was opened without checking never reached reportmondai, so its
        ' cell is skipped here, before the limit below.
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False
        ' Past 30 the record sheet's three columns of ten are full, so Form84 is shown and no
        ' problem is made. monsu only grows in this form, so every later click ends here too.
        If monsu > 30 Then
            Form84.Show()
            Form84.BringToFront()
            Exit Sub
        End If
        ' Lets the answer be checked once, by Enter in an answer box or by Button2. After that
        ' Enter only moves focus to Button1.
        han = True
        Button2.Show()
        Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString
        TextBox5.Text = ""
        Button1.Text = "次の問題"
        ' Button1 stays hidden until kurikaito or Button6 shows it, so a new problem cannot be
        ' requested before this one is graded or its solution opened.
        Button1.Hide()
        Form83.Close()
        fukai = 1
        uekai = 1
        kotafugo = ""
        kotafugoa = 1
        ' The prime table is refilled for every problem, but only indices 2 to 7 are read below.
        sosu(2) = 2
        sosu(3) = 3
        sosu(4) = 5
        sosu(5) = 7
        sosu(6) = 11
        sosu(7) = 13
        sosu(8) = 17
        sosu(9) = 19
        sosu(10) = 23
        sosu(11) = 29
        sosu(12) = 31
        sosu(13) = 37
        sosu(14) = 41
        sosu(15) = 43
        sosu(16) = 47
        sosu(17) = 53
        sosu(18) = 59
        sosu(19) = 61
        sosu(20) = 67
        sosu(21) = 71
        sosu(22) = 73
        sosu(23) = 79
        sosu(24) = 83
        sosu(25) = 89
        sosu(26) = 97

        Dim rand As New System.Random()  'インスタンスを作成
        PictureBox1.BringToFront()
        ' Erases the previous problem before the new one is drawn into the same bitmap.
        ggb.FillRectangle(Brushes.White, 0, 0, 594, 130)
        ' Both coefficients fall in 1..9 because the upper bound is exclusive. The largest m up to
        ' 10 that divides both is therefore their gcd: 6 and 4 give yaku 2, and the problem shows
        ' 3√p ÷ 2√q.
        fa1 = rnd.Next(1, 10)
        ba1 = rnd.Next(1, 10)
        yaku = 1
        For m As Integer = 1 To 10
            If fa1 Mod m = 0 And ba1 Mod m = 0 Then
                yaku = m
            End If
        Next

        ' The division yields a Double, but it is exact because yaku divides both values.
        fa1 = fa1 / yaku
        ba1 = ba1 / yaku
        ' rnd.Next(2, 8) yields index 2..7, so each radicand is 2, 3, 5, 7, 11 or 13, and the two
        ' may be equal.
        fa2 = sosu(rnd.Next(2, 8))
        ba2 = sosu(rnd.Next(2, 8))

        f1 = fa1.ToString
        f2 = fa2.ToString
        b1 = ba1.ToString
        b2 = ba2.ToString
        ' The product of two such primes is at most 169, so soto is 1 unless fa2 = ba2, in which
        ' case soto is that prime. For 5 and 5, soto is 5 and naka is 1; for 2 and 3, soto is 1
        ' and naka is 6.
        soto = 1
        For m As Integer = 1 To 41
            If (fa2 * ba2) Mod (m ^ 2) = 0 Then
                soto = m
            End If
        Next
        naka = fa2 * ba2 / soto / soto
        ' Rationalizing gives fa1√fa2 / (ba1√ba2) = fa1·soto·√naka / (ba1·ba2), and yaku2 is the
        ' gcd of the two outer numbers; the limit of 400 is well above 9·13. For fa1 2, ba1 3, fa2
        ' 2 and ba2 3, the numbers 2 and 9 have gcd 1, so the answer is 2√6 over 9.
        yaku2 = 1
        For m As Integer = 1 To 400
            If soto * fa1 Mod m = 0 And ba1 * ba2 Mod m = 0 Then
                yaku2 = m
            End If
        Next
        kotasita = ba1 * ba2 / yaku2
        kotasoto = fa1 * soto / yaku2
        kotanaka = naka.ToString
        ' When naka is 1 the answer is rational and both strings are plain integers. For example,
        ' 1√5 ÷ 1√5 gives soto 5 and yaku2 5, so both strings are "1", which only whole-number
        ' mode accepts.
        If naka = 1 Then
            kota1st = kotasoto.ToString
            kota2st = kotasita.ToString
        Else
            ' A coefficient of 1 is left off, so "√6" is expected rather than "1√6", and typed
            ' answers must match this exact text.
            If kotasoto = 1 Then
                kota1st = "√" + kotanaka
            Else
                kota1st = kotasoto.ToString + "√" + kotanaka
            End If
            kota2st = kotasita.ToString
        End If
        Dim h, i, j, k As Integer
        Dim t1, t2 As Integer
        ' j is the left margin and h is the width of the leading coefficient (27 px per character
        ' plus 8), which is 0 when the coefficient is 1 and not drawn. i and k are widths returned
        ' by ruto. Each ruto call pastes an opaque white block 350 px wide, so anything to the
        ' right of it must be drawn afterwards.
        j = 50
        If f1 = "1" Then
            h = 0
        Else
            h = f1.Length * 27 + 8
            ggb.DrawString(f1, fnbig, Brushes.Black, j, 40)
        End If

        i = ruto(h + j, 40, f2)
        ggb.DrawString("÷", fnbig, Brushes.Black, h + i + j, 40)
        ggb.DrawString(b1, fnbig, Brushes.Black, h + i + 50 + j, 40)

        ' b1 is always one digit. When it is "1", the radical starts only 5 px past where b1 was
        ' drawn, so its opaque block overlaps that digit; otherwise the radical starts after the
        ' digit.
        If b1 = "1" Then
            k = ruto(h + i + j + 55, 40, b2)
            ggb.DrawString("=", fnbig, Brushes.Black, h + i + k + 60 + j, 40)
        Else
            k = ruto(h + i + j + 85, 40, b2)
            ggb.DrawString("=", fnbig, Brushes.Black, h + i + k + 90 + j, 40)
        End If
        PictureBox1.Image = rutovas
        kota2 = 1
        kotafu = 1
        TextBox1.Text = t1
        TextBox2.Text = t2
        ' uekai is set directly rather than through bunseikirikae, ending at 2, so every problem
        ' opens in fraction mode. Button5 and the fraction boxes are arranged by hand to match.
        uekai = 3
        fukai = 1
        PictureBox2.BringToFront()
        TextBox5.BringToFront()
        TextBox5.Focus()
        TextBox5.Focus()
        uekai = 2
        fukai = 1
        TextBox6.Text = ""
        TextBox7.Text = ""
        PictureBox2.BringToFront()
        Label2.BringToFront()
        TextBox6.BringToFront()
        TextBox7.BringToFront()
        Button5.Text = "切替"
        TextBox6.Focus()
        ' kaitomae shows the prompt panel. monde then copies the bare problem into cell monsu, so
        ' a problem that is never answered still appears in the record.
        kaitomae()
        monde()
        Me.BringToFront()
        If kaitohan = False And kaisetu = True Then
            monsu = monsu + 1
        End If
        kaitohan = False
        kaisetu = False

    End Sub

    ''' <summary>
    ''' The fraction boxes accept only digits and Backspace. The numpad symbols handled in KeyDown,
    ''' and the letter R, therefore never arrive as typed characters.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox6.KeyPress




        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso
            e.KeyChar <> vbBack Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' TextBox7 uses the same filter, so its √ can only be added by code, through the R key or
    ''' Button7.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox7.KeyPress
        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso
            e.KeyChar <> vbBack Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Each status panel is drawn on a fresh bitmap. Only the Graphics and Font are disposed here;
    ''' the bitmap is handed to PictureBox3 to display.
    ''' </summary>
    Sub kaitomae()
        Dim m As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(m)
        Dim f As New Font("Arial", 20)
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", f, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", f, Brushes.DimGray, 10, 65)
        g.Dispose()
        f.Dispose()
        PictureBox3.Image = m
    End Sub

    ''' <summary>
    ''' Shown after a correct answer.
    ''' </summary>
    Sub kaitogosei()
        Dim m As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(m)
        Dim f As New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", f, Brushes.Violet, 16, 36)
        g.Dispose()
        f.Dispose()
        PictureBox3.Image = m
    End Sub
    ''' <summary>
    ''' Shown after a wrong answer.
    ''' </summary>
    Sub kaitogomati()
        Dim m As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(m)
        Dim f As New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", f, Brushes.Gray, 16, 39)
        g.Dispose()
        f.Dispose()
        PictureBox3.Image = m
    End Sub
    ''' <summary>
    ''' Shown after grading or after opening the solution, as a prompt to request the next problem.
    ''' </summary>
    Sub tokikata()
        Dim m As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(m)
        Dim f As New Font("Arial", 20)
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", f, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", f, Brushes.DimGray, 20, 65)
        g.Dispose()
        f.Dispose()
        PictureBox3.Image = m
    End Sub
    ''' <summary>
    ''' Finds the cell from monsu: the row is monsu mod 10, with 0 mapped to 10, and the column is
    ''' the ceiling of monsu/10. For monsu 13 that is row 3 and column 2, pasted at x 250, y 100 and
    ''' scaled to 200×50. monsu itself is left unchanged here.
    ''' </summary>
    Public Sub monde()
        If kirokuhyouji = True Then
            Form82.Show()
        End If

        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)
        Dim c1 As New Bitmap(PictureBox1.Image)
        Dim g1 As Graphics = Graphics.FromImage(canvasall)
        g1.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' After the first call Form82 already displays canvasall, the very bitmap g1 draws on. Its
        ' image is therefore copied first and then drawn back, stretched to the box's current
        ' size, beneath the new cell.
        If Not Form82.PictureBox1.Image Is Nothing Then
            Dim w As New Bitmap(Form82.PictureBox1.Image)

            g1.DrawImage(w, 0, 0, Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            w.Dispose()
        End If
        g1.DrawImage(c1, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g1.Dispose()
        c1.Dispose()
        Form82.PictureBox1.Image = canvasall
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        bunseikirikae()
    End Sub
    ''' <summary>
    ''' Draws the graded image into the same cell as monde, then advances monsu. It is the step that
    ''' moves monsu past a graded problem, while Button1_Click moves it past a skipped one.
    ''' </summary>
    Public Sub reportmondai()
        If kirokuhyouji = True Then
            Form82.Show()
        End If
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)
        Dim c1 As New Bitmap(PictureBox1.Image)
        Dim g1 As Graphics = Graphics.FromImage(canvasall)
        g1.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        If Not Form82.PictureBox1.Image Is Nothing Then
            Dim w As New Bitmap(Form82.PictureBox1.Image)

            g1.DrawImage(w, 0, 0, Form82.PictureBox1.Width, Form82.PictureBox1.Height)
            w.Dispose()
        End If
        g1.DrawImage(c1, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g1.Dispose()
        c1.Dispose()
        Form82.PictureBox1.Image = canvasall
        monsu = monsu + 1
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    ''' <summary>
    ''' Opens the solution. Button2 is hidden, but han stays True, so Enter in an answer box can
    ''' still grade. kaisetu is set only when a problem image exists; if kaitohan is still False at
    ''' the next Button1_Click, this problem's cell is skipped.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        tokikata()
        If PictureBox1.Image Is Nothing Then Exit Sub
        Form83.Show()
        kaisetu = True
        Form83.Focus()
    End Sub
    ''' <summary>
    ''' Grades the current answer at most once. Empty input restores Button2, leaves han True and
    ''' leaves PictureBox1 untouched, so the user can retry.
    ''' </summary>
    Sub kurikaito()
        Dim gg As Graphics
        If han = False Then Exit Sub
        Button2.Hide()
        Button1.Show()
        ' Works on a copy of the problem image, which replaces PictureBox1's image only after the
        ' answer has been stamped on it.
        Dim c As New Bitmap(PictureBox1.Image)
        gg = Graphics.FromImage(c)
        If uekai = 3 Then
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                gg.Dispose()
                c.Dispose()
                Exit Sub
            End If
            ' Whole-number mode compares kota1st with the single box, and holds only for an
            ' answer whose denominator is 1.
            If kota1st = TextBox5.Text And kota2st = "1" Then
                ' Tints the area from x 450, where the typed answer is redrawn below.
                gg.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString
            Else
                gg.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString
                ' With CheckBox1 ticked, Form83 opens automatically after a wrong answer.
                If CheckBox1.Checked = True Then
                    Form83.Show()
                    Form83.Focus()
                End If
            End If
        End If
        If uekai = 2 Then
            If TextBox6.Text = "" Or TextBox7.Text = "" Then
                Button1.Hide()
                Button2.Show()
                gg.Dispose()
                c.Dispose()
                Exit Sub
            End If
            ' The comparison is plain text, so only the exact reduced form passes. For an expected
            ' 2√6 over 9, "2√6" over "9" passes, while "4√6" over "18" fails, and any denominator
            ' typed as "1" fails.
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
                    Form83.Show()
                    Form83.Focus()
                End If
            End If
        End If
        ' From here on the problem cannot be graded again, and Enter in the boxes only moves focus
        ' to Button1.
        han = False
        ' This is Double division, so 2 correct out of 3 shows as a long decimal such as 66.66…;
        ' Label6 is at least 1 because Button1_Click incremented it.
        Label10.Text = (Integer.Parse(Label8.Text) * 100 / Integer.Parse(Label6.Text)).ToString
        Dim ten, ss, len, furi As Integer
        Dim rgstr, lfstr As String

        ' The typed answer is redrawn at 40 pt, allowing about 29 px per character from x 450,
        ' with a bar over the text after √. For "2√6", ss is 1, so the radicand starts at 1·29 +
        ' 485 = 514, and ten = 1·29 + 15 gives a bar from 514 to 558.
        If uekai = 3 Then
            ss = TextBox5.Text.IndexOf("√")
            len = ss * 29 + 490 - 5
            If ss = -1 Then
                gg.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                lfstr = TextBox5.Text.Substring(0, ss + 1)
                rgstr = TextBox5.Text.Substring(ss + 1)
                ten = rgstr.Length * 29 + 15
                gg.DrawString(lfstr, fnt, Brushes.Black, 450, 40)
                gg.DrawLine(rutopen, len, 45, len + ten, 45)
                gg.DrawString(rgstr, fnt, Brushes.Black, len, 40)
            End If
        End If
        ' Without √, ss is -1, so len is 456, and the bar width comes from the longer box, with
        ' each part centred by furi. For "2" over "9", ten is 39, the bar runs from 450 to 503,
        ' and furi = (456+39−455−29)/2 = 5.5, which is stored rounded to 6.
        If uekai = 2 Then
            ss = TextBox7.Text.IndexOf("√")
            len = ss * 29 + 490 - 5
            If ss = -1 Then
                If TextBox6.Text.Length > TextBox7.Text.Length Then
                    ten = TextBox6.Text.Length * 29 + 10
                Else
                    ten = TextBox7.Text.Length * 29 + 10
                End If

                gg.DrawLine(rutopen, 450, 68, len + ten + 8, 68)
                furi = (len + ten - 455 - (TextBox7.Text.Length * 29)) / 2
                gg.DrawString(TextBox7.Text, fnt, Brushes.Black, 450 + furi, 10)
                furi = (len + ten - 455 - (TextBox6.Text.Length * 29)) / 2
                gg.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + furi, 70)

            Else
                ' A numerator containing √ is split as in whole-number mode, but drawn on the
                ' upper line, with its radical bar at y 15; the denominator is centred under the
                ' fraction bar.
                lfstr = TextBox7.Text.Substring(0, ss + 1)
                rgstr = TextBox7.Text.Substring(ss + 1)
                ten = rgstr.Length * 29 + 15
                gg.DrawString(lfstr, fnt, Brushes.Black, 450, 10)
                gg.DrawLine(rutopen, len, 15, len + ten, 15)
                gg.DrawString(rgstr, fnt, Brushes.Black, len, 10)
                gg.DrawLine(rutopen, 450, 68, len + ten + 5, 68)
                furi = (len + ten - 455 - (TextBox6.Text.Length * 29)) / 2
                gg.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + furi, 70)

            End If
        End If
        gg.Dispose()
        PictureBox1.Image = c
        PictureBox1.BringToFront()
        ' kaitohan stops the next Button1_Click from skipping this cell, and reportmondai then
        ' stores the graded image and advances monsu.
        kaitohan = True
        reportmondai()
    End Sub

    ''' <summary>
    ''' Enter grades while han is True and otherwise moves on to Button1. R appends √ (KeyPress
    ''' drops the letter itself) and places Label15 just after the text, with Left = 500 + 29·length
    ''' and width 165 − 29·length, so "2√" gives Left 558 and width 107. Numpad / switches to
    ''' fraction mode.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
            Else
                kurikaito()

            End If
        End If
        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 165 - (TextBox5.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + (TextBox5.Text.Length * 29)
            Label15.BringToFront()
        End If
        If e.KeyCode = Keys.Divide Then
            bunseikirikae()
            TextBox6.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Hides the bar once the √ has been deleted; the bar is not repositioned as more digits are
    ''' typed.
    ''' </summary>
    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        If TextBox7.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' Inserts √ into the box for the current mode and places the bar at Top 137 under the
    ''' whole-number box or Top 105 under the numerator box.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If uekai = 3 Then
            TextBox5.Focus()
            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 165 - (TextBox5.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + (TextBox5.Text.Length * 29)
            Label15.BringToFront()
        End If
        If uekai = 2 Then
            TextBox7.Focus()
            TextBox7.Text = TextBox7.Text + "√"
            TextBox7.Select(TextBox7.Text.Length, 0)
            Label15.Width = 165 - (TextBox7.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 105
            Label15.Left = 500 + (TextBox7.Text.Length * 29)
            Label15.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Numpad * jumps to the numerator box. Successive presses of + alternate, through kotafugokai,
    ''' between "+" with fukai 3 and blank with fukai 1, while − sets "-", -1 and fukai 2. All of
    ''' these set uekai to 2 without rearranging any controls.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
            Else
                kurikaito()
            End If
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
                kotafugo = "+"
                kotafugoa = 1
                fukai = 3
                kotafugokai = False
            Else
                kotafugo = ""
                kotafugoa = 1
                fukai = 1
                kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2

        End If

    End Sub

    ''' <summary>
    ''' Mirrors TextBox6's keys, with * jumping back to the denominator box, and adds R, which
    ''' inserts √ just as in the whole-number box but with the bar at the numerator's height.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = False Then
                Button1.Focus()
            Else
                kurikaito()
            End If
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
                kotafugo = "+"
                kotafugoa = 1
                fukai = 3
                kotafugokai = False
            Else
                kotafugo = ""
                kotafugoa = 1
                fukai = 1
                kotafugokai = True
            End If
        End If
        If e.KeyCode = Keys.Subtract Then
            uekai = 2
            kotafugo = "-"
            kotafugoa = -1
            fukai = 2

        End If

        If e.KeyCode = Keys.R Then
            TextBox7.Text = TextBox7.Text + "√"
            TextBox7.Select(TextBox7.Text.Length, 0)
            Label15.Width = 165 - (TextBox7.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 105
            Label15.Left = 500 + (TextBox7.Text.Length * 29)
            Label15.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Unlike the fraction boxes, the whole-number box also lets '-' and '.' be typed.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso
           e.KeyChar <> vbBack AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Cycles between 2 and 3: any value above 3 wraps to 2, and lower values step up by one. Every
    ''' switch clears all three boxes, so partly typed input is lost.
    ''' </summary>
    Public Sub bunseikirikae()
        uekai = uekai + 1
        If uekai > 3 Then
            uekai = 2
        End If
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
    ''' Closing this form also closes the forms it works with.
    ''' </summary>
    Private Sub Form81_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Form82.Close()
        Form83.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
        Form17.Close()
        Form64.Close()

    End Sub

    ''' <summary>
    ''' The help text describes the / and * keys and the + and − keys that the answer boxes' KeyDown
    ''' handlers act on.
    ''' </summary>
    Private Sub PictureBox3_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" + vbLf + vbLf +
                        "　分数と整数の切替えは，「/」でも切替えができます。" + vbLf + vbLf +
                       "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" + vbLf + vbLf +
                       "　分数の符号の切替えは，「+-」でもできます。", "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' kurikaito returns at once while han is False, so Enter here grades only when a problem is
    ''' still pending.
    ''' </summary>
    Private Sub Button1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            kurikaito()
        End If
    End Sub

    ''' <summary>
    ''' With a one-character ssc, the length difference is the count: "1×2×3" with "×" gives 5 − 3 =
    ''' 2. For a longer ssc the difference would be the count times its length.
    ''' </summary>
    Function countchar(ByVal ss As String, ByVal ssc As String) As Integer
        '指定した文字の文字数を数える
        Dim len As Integer
        '検索対象文字列から検索文字列を削除する
        Dim otherString As String = ss.Replace(ssc, "")
        '文字数の差分を求める
        len = ss.Length - otherString.Length
        Return len
    End Function
    ''' <summary>
    ''' Estimates the pixel width of an expression string. It allows 31 for each ×, ÷ and full-width
    ''' ＋; 18 for each -, ( and ); 15 per half-width space; 40 per full-width space; 30 for any
    ''' other character; plus 7. For example, "2×3" gives 2·30 + 31 + 7 = 98, and a half-width '+'
    ''' counts as an ordinary character.
    ''' </summary>
    Function dotsu(ByVal sss As String) As Integer
        Dim kake, wari, tasi, minus, mozisu As Integer
        '掛け算の数
        kake = countchar(sss, "×")
        '割り算の数
        wari = countchar(sss, "÷")
        '足し算の数
        tasi = countchar(sss, "＋")
        Dim enzan As Integer = kake + wari + tasi
        '引き算の数
        minus = countchar(sss, "-")
        Dim kakko1 As Integer = countchar(sss, "(")
        Dim kakko2 As Integer = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2
        Dim hankaku As Integer = countchar(sss, " ")
        Dim zenkaku As Integer = countchar(sss, "　")
        mozisu = sss.Length - enzan - kigou - hankaku - zenkaku
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7

    End Function
    ''' <summary>
    ''' Draws √ over the radicand with a small "2" inside the radical; a negative fugo wraps the
    ''' radicand in "(-…)" and shifts by s. It returns the advance 38 + 27·length + 11 + s: "3"
    ''' gives 90, and "(-3)" gives 38 + 108 + 11 − 4 = 153. An empty sn returns 0 and draws nothing.
    ''' </summary>
    Public Function rutonaka2(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugo As Integer, ByVal sn As String) As Integer

        If sn = "" Then
            Return 0
        End If
        Dim sns As String
        Dim iti As Integer
        Dim s As Object
        If fugo = -1 Then
            sns = "(-" + sn + ")"
            s = -4
        Else
            sns = sn
            s = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sns, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * sns.Length + 38 - 8 + s, 6)
        g.DrawLine(rutopen, 38, 5, 27 * sns.Length + 20 + 38 + s, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        iti = 38 + 27 * sns.Length + 2 + 9 + s
        Return iti
    End Function
    ''' <summary>
    ''' Both parts are required. The longer of √usn and √ssn starts at x 0, and the shorter is
    ''' shifted by half the length difference times 27: "12" over "3" gives 13.5, stored as 14. The
    ''' fraction bar sits at y 53, and the call returns 38 + 27·2 + 20 = 112.
    ''' </summary>
    Public Function rutobun2(ByVal itix As Integer, ByVal itiy As Integer, ByVal usn As String, ByVal ssn As String) As Integer
        Dim iti, sus As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        Dim suu As String
        If usn.Length > ssn.Length Then
            suu = usn
        Else
            suu = ssn
        End If
        sus = (Math.Abs(usn.Length - ssn.Length) * 27) / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, sus, 40 + 15)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + sus, 40 + 16)
            gb.DrawLine(rutopen, 38 + sus, 60, 27 * ssn.Length + 20 + 38 + sus, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, sus, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + sus, 1)
            gb.DrawLine(rutopen, 38 + sus, 5, 27 * usn.Length + 20 + 38 + sus, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 40 + 15)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 40 + 16)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * suu.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        iti = 38 + 27 * suu.Length + 20

        rutobun2 = iti
    End Function

    ''' <summary>
    ''' Draws √ssn, optionally followed by ×nsn under the same bar. sisu above 1 adds a "2" after
    ''' ssn and shifts by 22, but an empty nsn overrides plus to −10. For ssn "5" with no nsn and
    ''' sisu 1, the bar ends at 99 and the call returns 89; with nsn "2" it returns 38 + 54 + 34 +
    ''' 27 = 153.
    ''' </summary>
    Public Function rutosoto(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim iti, plus As Integer
        Dim s As String
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            plus = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            plus = 0
        End If
        If nsn = "" Then
            s = ""
            plus = -10
        Else
            s = "×" + nsn
        End If
        g.DrawString(s, fnbig, Brushes.Black, 27 * ssn.Length + 38 + plus, 0)
        g.DrawLine(rutopen, 38, 5, 27 * s.Length + 82 + plus + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        iti = 38 + 27 * s.Length + 34 + plus + 27 * ssn.Length
        rutosoto = iti
    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn), with a "2" after the bar when sisu is above 1. "2" and "3" return 38 + 81
    ''' + 38 = 157, or 164 with the exponent. An empty part returns 0.
    ''' </summary>
    Public Function rutosoto2(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim iti, plus As Integer, s As String
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        s = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(s, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            plus = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * s.Length + 20 + 38 + 7 + plus, 6)
        Else
            plus = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * s.Length + 20 + 38 + 28 + plus, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        iti = 38 + 27 * s.Length + 10 + 18 + 10 + plus
        Return iti
    End Function
    ''' <summary>
    ''' Pastes an opaque 350×80 block at (itix, itiy) and returns 38 + 27·length + 10, so "3" gives
    ''' 75 and "13" gives 102.
    ''' </summary>
    Public Function ruto(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn As String) As Integer

        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim iti As Integer = 38 + 27 * sn.Length + 10

        ruto = iti
    End Function

    ''' <summary>
    ''' Draws "(√sn)" or "(-√sn)", the latter shifted 30 px, and writes the value of sisu itself
    ''' after ")" when it is above 1, which adds 20 to the advance. "2" positive returns 130 with
    ''' sisu 2 and 110 with sisu 1.
    ''' </summary>
    Public Function rutokakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal sn As String, ByVal sisu As Integer) As Integer
        Dim iti As Integer
        If sn = "" Then
            Return 0
        End If
        Dim zure As Integer
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            zure = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            zure = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + zure, 0)
        g.DrawLine(rutopen, 58 + zure, 5, 27 * sn.Length + 73 + zure, 5)
        g.DrawString(")", fnbig, Brushes.Black, 27 * sn.Length + 38 + 32 + zure, 0)
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 27 * sn.Length + 38 + 55 + zure, 0)
            iti = 38 + 27 * sn.Length + 65 + zure
        Else
            iti = 38 + 27 * sn.Length + 45 + zure
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        Return iti
    End Function

    ''' <summary>
    ''' The radical is drawn in mgaa and stretched into mgbb at 350×160, doubling its height. The
    ''' stretched block is opaque and fills mgbb, so no separate clearing is needed before the patch
    ''' and bars. It returns 0 only when both parts are empty; for "1" over "2" it returns 38 + 27 +
    ''' 15 = 80.
    ''' </summary>
    Public Function rutobun(ByVal itix As Integer, ByVal itiy As Integer, ByVal usn As String, ByVal ssn As String) As Integer
        Dim iti, sus As Integer, suu As String
        If usn.Length > ssn.Length Then
            suu = usn
        Else
            suu = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * suu.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * suu.Length + 20 + 35, 54)
        sus = (Math.Abs(usn.Length - ssn.Length) * 27) / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + sus, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + sus, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        iti = 38 + 27 * suu.Length + 15
        Return iti
    End Function

    ''' <summary>
    ''' Works like rutobun inside parentheses. ")" is drawn into mgaa before the stretch, so it
    ''' grows with the radical, and the minus sign is drawn on mgbb afterwards. zure is 30 when
    ''' negative and −2 otherwise, and the call returns 38 + 27·length + 53 + zure, or + 60 with an
    ''' exponent: "1" over "2" positive gives 116.
    ''' </summary>
    Public Function rutobunkakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal usn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        Dim iti, sus As Integer, suu As String, zure As Integer
        If usn.Length > ssn.Length Then
            suu = usn
        Else
            suu = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            zure = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            zure = -2
        End If
        iti = 38 + 27 * suu.Length + 17 + 20 + zure
        g.DrawString(")", fnbig, Brushes.Black, iti, 0)
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 38 + 18 + zure, 0, 45, 20)

        gb.DrawLine(rutopen, 35 + 18 + zure, 5, 27 * suu.Length + 20 + 58 + zure, 5)
        gb.DrawLine(rutopen, 40 + 20 + zure, 54, 27 * suu.Length + 20 + 55 + zure, 54)
        sus = (Math.Abs(usn.Length - ssn.Length) * 27) / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 20 + zure, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 20 + sus + zure, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 20 + sus + zure, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 20 + zure, 50)
        End If
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * suu.Length + 55 + zure, 0)
            iti = 38 + 27 * suu.Length + 60 + zure
        Else
            iti = 38 + 27 * suu.Length + 53 + zure
        End If

        ggb.DrawImage(mgbb, itix, itiy)
        Return iti
    End Function

    ''' <summary>
    ''' Tidies the 1s before drawing: a coefficient of "1" is dropped unless its radicand is also
    ''' "1", in which case the radicand is dropped, and a radicand of "1" is dropped. So "1" with
    ''' "3" shows √3, "2" with "1" shows 2, and "1" with "1" shows 1, in both numerator and
    ''' denominator.
    ''' </summary>
    Public Function rutobun3(ByVal itix As Integer, ByVal itiy As Integer, ByVal musn As String, ByVal mssn As String, ByVal usn As String, ByVal ssn As String) As Integer
        Dim iti, sus As Integer, suu As String
        If musn = "1" Then
            If usn = "1" Then
                musn = "1"
                usn = ""
            Else
                musn = ""
            End If
        Else
            If usn = "1" Then
                usn = ""
            End If
        End If
        If mssn = "1" Then
            If ssn = "1" Then
                mssn = "1"
                ssn = ""
            Else
                mssn = ""
            End If
        Else
            If ssn = "1" Then
                ssn = ""
            End If
        End If
        ' suu joins coefficient and radicand, so its length is the digit count of the wider side,
        ' and sus centres the narrower side.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            suu = usn + musn
        Else
            suu = ssn + mssn
        End If
        sus = (Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27) / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            ' A bare coefficient, whose radicand was dropped, is centred across the whole width as
            ' ((27·len(suu) + 63) − 27·len)/2. With suu of length 2 and the coefficient "2", that
            ' is (117 − 27)/2 = 45.
            If usn = "" Then
                iti = ((27 * suu.Length + 20 + 38 + 5) - (27 * musn.Length)) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, iti, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
                gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + musn.Length * 27, 1)
                gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)
            End If

            If ssn = "" Then
                iti = ((27 * suu.Length + 20 + 38 + 5) - (27 * mssn.Length)) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, iti, 40 + 15)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, sus, 40 + 15)
                gb.DrawString("√", fnbig, Brushes.Black, sus + mssn.Length * 27, 40 + 15)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + sus + mssn.Length * 27, 40 + 16)
                gb.DrawLine(rutopen, 38 + sus + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + sus + mssn.Length * 27, 60)
            End If
        Else
            If usn = "" Then
                iti = ((27 * suu.Length + 20 + 38 + 5) - (27 * musn.Length)) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, iti, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, sus, 0)
                gb.DrawString("√", fnbig, Brushes.Black, sus + musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + sus + musn.Length * 27, 1)
                gb.DrawLine(rutopen, 38 + sus + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + sus + musn.Length * 27, 5)
            End If
            If ssn = "" Then
                iti = ((27 * suu.Length + 20 + 38 + 5) - (27 * mssn.Length)) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, iti, 40 + 15)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, 0, 40 + 15)
                gb.DrawString("√", fnbig, Brushes.Black, mssn.Length * 27, 40 + 15)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssn.Length * 27, 40 + 16)
                gb.DrawLine(rutopen, 38 + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + mssn.Length * 27, 60)
            End If
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * suu.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        ' The advance is 38 + 27·len(suu) + 20, the same as rutobun2 for an equally wide fraction.
        iti = 38 + 27 * suu.Length + 20
        rutobun3 = iti
    End Function

End Class
