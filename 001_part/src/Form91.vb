' Runs a drill on dividing square roots, with up to 30 problems. Each problem √A ÷ √B is
' generated, drawn as a bitmap, and the learner types the simplified answer as one expression or
' as a numerator over a denominator. Button1_Click picks the numbers, works out the expected
' strings kota1st and kota2st, draws the problem through ruto onto rutovas, and calls monde to
' stamp a thumbnail into canvasall, the record sheet shown on Form92. kurikaito compares the typed
' text, echoes it beside the problem and calls reportmondai, which redraws that cell and advances
' monsu. The flags han, kaitohan and kaisetu carry state between these calls, and uekai (2 for
' fraction entry, 3 for single-box entry) decides which boxes are read.
Imports System.Drawing.Drawing2D
Public Class Form91

    ''' <summary>
    ''' monsu is the 1-based number of the current problem on the record sheet, and monsux and
    ''' monsuy are its column and row there. fa1 and fa2, and ba1 and ba2, hold each operand as
    ''' coefficient and radicand, so the first operand shown is √(fa1·fa1·fa2).
    ''' </summary>
    Public fa1, ba1, fa2, ba2, monsu, monsux, monsuy, uekai As Integer
    Public kotafugo, fugof, fugob As String
    ''' <summary>
    ''' kota1st and kota2st are the expected numerator and denominator strings that kurikaito
    ''' compares with the text boxes. kotanaka is the reduced radicand as text.
    ''' </summary>
    Public f1, b1, f2, b2, kota1st, kota2st, kotanaka As String
    Public fugofa, fugoba, kota1, kota2, kotafu, kotafugoa As Integer
    ''' <summary>
    ''' soto and naka split fa2·ba2 into soto²·naka. kotasoto and kotasita are the answer's reduced
    ''' outer coefficient and denominator.
    ''' </summary>
    Public fukai, yaku, yaku2, zenkai, soto, naka, kotasoto, kotasita As Integer
    ''' <summary>
    ''' Sized from Form92's picture box when this form is created, so Form92 must exist by then. It
    ''' accumulates every problem thumbnail across the session.
    ''' </summary>
    Public canvasall As New Bitmap(Form92.PictureBox1.Width, Form92.PictureBox1.Height)
    ''' <summary>
    ''' kirokuhyouji tracks whether Form92 should be visible. han allows one answer check per
    ''' problem.
    ''' </summary>
    Public kirokuhyouji, han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan is set once an answer has been checked and recorded. kaisetu is set when Button6
    ''' opened the explanation form. Button1_Click reads the pair to decide whether monsu still
    ''' needs advancing.
    ''' </summary>
    Public kaitohan As Boolean
    Public kaisetu As Boolean
    ''' <summary>
    ''' monpattern records which generator branch built the current problem, 1 or 2.
    ''' </summary>
    Public monpattern, sisu1, sisu2, maeato As Integer
    Public kotafugokai As Boolean
    ''描画用---------------------------------
    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Holds the problem image that Button1_Click draws through ggb and assigns to PictureBox1.
    ''' Every ruto* helper stamps its piece here at the caller's coordinates.
    ''' </summary>
    Dim rutovas As New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Scratch bitmap for one-line radicals. Each one-line helper whites out all of it before
    ''' drawing, then copies it onto rutovas.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Double-height scratch bitmap for two-line pieces such as fractions under or beside a root.
    ''' </summary>
    Dim mgbb As New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Four-pixel pen used for every overbar and fraction bar, both on the problem image and in the
    ''' echoed answer.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)
    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Indexes 2 to 26 hold the primes up to 97 once Button1_Click has filled them. Indexes 0 and 1
    ''' stay zero.
    ''' </summary>
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer
    ''----------------------------------------------
    Private Sub Form91_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts with the record sheet shown and monsu at 1, the first sheet cell. uekai is set to
        ' 2 so that the bunseikirikae call at the end flips it to 3, opening in single-box entry
        ' with TextBox5.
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
        ' Label15 is the overbar that follows a typed √. Zero width hides it until one is
        ' inserted.
        Label15.Width = 0
        Label15.SendToBack()

        bunseikirikae()
    End Sub
    ''記録の表示切替
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form92.Hide()
        End If
        If kirokuhyouji = True Then
            Form92.Show()
            Form92.PictureBox1.Image = canvasall
        End If
    End Sub
    ''' <summary>
    ''' Maps a random draw below hani onto the values 2 to 26, the index range filled in sosu, with
    ''' the low values weighted more. Draws 0 to 10 give 2, and each later band covers two to four
    ''' draws. For example, hani = 41 draws 0 to 40 and so yields only 2 to 5, with 2 the most
    ''' likely. A hani above 104 returns 2 at once. A negative hani makes rnd.Next throw, and hani =
    ''' 0 draws 0 and yields 2.
    ''' </summary>
    Public Function sosuform(hani As Integer) As Integer
        If hani > 104 Then Return 2
        Dim ff As Integer
        ff = rnd.Next(0, hani)
        Select Case ff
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

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A problem closed with 解答 (kaisetu) and never checked (kaitohan) did not advance monsu
        ' in reportmondai. Advancing it here, before the limit below, gives the next problem a
        ' fresh cell on the sheet.
        If kaitohan = False And kaisetu = True Then monsu = monsu + 1
        ' Both flags are cleared so the new problem starts unchecked and without an open
        ' explanation.
        kaitohan = False
        kaisetu = False
        ' Thirty problems fill the ten-row, three-column sheet. Past that, Form94 is shown instead
        ' of a new problem.
        If monsu > 30 Then
            Form94.Show()
            Form94.BringToFront()
        Else
            ' han lets the answer be checked once, by Enter in an answer box or by Button2. Later
            ' Enters just move focus to Button1.
            han = True

            Button2.Show()
            ''問題数に１加える
            Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString()

            ''答え入力Boxを空に，問題ボタンを消す
            TextBox5.Text = ""
            Button1.Text = "次の問題"
            Button1.Hide()

            ' Closing Form93 removes an explanation left open from the previous problem, whether
            ' Button6 or a wrong answer opened it.
            Form93.Close()
            ''フラグを初期に戻す
            fukai = 1
            uekai = 1
            kotafugo = ""
            kotafugoa = 1

            ''素数の表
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
            Dim r As New Random()
            PictureBox1.BringToFront()
            ' Whites out the area of rutovas that the helpers below draw the new problem into.
            ggb.FillRectangle(Brushes.White, 0, 0, 631 - 37, 130)

            ' rnd.Next(0, 5) is 0 to 4, so pattern 1 is taken three times in five.
            If (rnd.Next(0, 5)) < 3 Then
                ''ルートの中が素数の時
                monpattern = 1
                ' rnd.Next(2, 8) picks index 2 to 7, so each radicand is one of the primes 2, 3,
                ' 5, 7, 11 and 13.
                fa2 = (sosu(rnd.Next(2, 7 + 1)))
                ba2 = (sosu(rnd.Next(2, 7 + 1)))
                ' Larger primes get smaller coefficients. Radicand 2 or 3 allows 2 to 9, radicand
                ' 5 allows 2 to 5 (the 4 To 5 case can only match 5), and 7, 11 or 13 fix the
                ' coefficient at 2. ba1 may also be 1.
                Select Case fa2
                    Case 2 To 3
                        fa1 = rnd.Next(2, 9 + 1)
                    Case 4 To 5
                        fa1 = rnd.Next(2, 5 + 1)
                    Case Else
                        fa1 = 2
                End Select
                Select Case ba2
                    Case 2 To 3
                        ba1 = rnd.Next(1, 9 + 1)
                    Case 4 To 5
                        ba1 = rnd.Next(1, 5 + 1)
                    Case Else
                        ba1 = 2
                End Select
                yaku = 1
                ''最大公約数を探す
                For i = 1 To 10
                    If fa1 Mod i = 0 And ba1 Mod i = 0 Then
                        yaku = i
                    End If
                Next i

                ' The division is exact, so assigning the Double quotient back to Integer loses
                ' nothing.
                fa1 = fa1 / yaku
                ba1 = ba1 / yaku
            Else
                ''ルートの中が２～１００の時
                monpattern = 2
                ' Here fa1 and ba1 start as whole radicands from 2 to 100 and are then split into
                ' a coefficient and a remaining radicand.
                fa1 = rnd.Next(2, 100 + 1)
                ba1 = rnd.Next(2, 100 + 1)
                yaku = 1
                ''２乗の約数を探す
                For i = 1 To 10 + 1
                    ' ^ binds tighter than Mod, so this tests fa1 Mod (i²), and the largest such i
                    ' wins. 11² exceeds 100, so only i up to 10 can match. Example: 72 is
                    ' divisible by 4, 9 and 36, so yaku is 6, fa2 becomes 72/36 = 2 and fa1
                    ' becomes 6.
                    If fa1 Mod i ^ 2 = 0 Then
                        yaku = i
                    End If
                Next i

                '２乗の約数で割る
                fa2 = fa1 / yaku / yaku
                fa1 = yaku
                yaku = 1
                ''２乗の約数を探す
                For i = 1 To 10 + 1
                    If ba1 Mod i ^ 2 = 0 Then
                        yaku = i
                    End If
                Next i

                '２乗の約数で割る
                ba2 = ba1 / yaku / yaku
                ba1 = yaku
            End If

            f1 = fa1.ToString()
            f2 = fa2.ToString()
            b1 = ba1.ToString()
            b2 = ba2.ToString()

            soto = 1
            ''ルートの中の数の２乗の約数を探す
            For i = 1 To 100
                ' Takes the largest i up to 100 with i² dividing fa2·ba2, then naka =
                ' fa2·ba2/soto². This rationalises √fa2/√ba2 into √(fa2·ba2)/ba2. Example: fa2 =
                ' ba2 = 2 gives soto 2 and naka 1.
                If (fa2 * ba2) Mod (i ^ 2) = 0 Then
                    soto = i
                End If
            Next i

            '２乗の約数で割る
            naka = (fa2 * ba2) / soto / soto

            ''約分する数を探す
            yaku2 = 1
            ' Keeps the largest i up to 400 that divides both fa1·soto and ba1·ba2, which is the
            ' factor used to reduce the answer. Example: √18 ÷ √12 has fa1 3, fa2 2, ba1 2 and ba2
            ' 3. soto is 1 and naka is 6. The common factor of 3 and 6 is 3, so kotasoto is 1 and
            ' kotasita is 2.
            For i = 1 To 400
                If soto * fa1 Mod i = 0 And ba1 * ba2 Mod i = 0 Then
                    yaku2 = i
                End If
            Next i

            kotasita = (ba1 * ba2) / yaku2
            kotasoto = (fa1 * soto) / yaku2

            ''答えの文字列
            kotanaka = naka.ToString

            ' The expected answer is kota1st over kota2st. When naka is 1 no root remains and both
            ' are plain integers. Otherwise a coefficient of 1 is left out, so the example above
            ' expects √6 over 2.
            If naka = 1 Then
                kota1st = kotasoto.ToString
                kota2st = kotasita.ToString
            Else
                If kotasoto = 1 Then
                    kota1st = "√" + kotanaka
                Else
                    kota1st = kotasoto.ToString + "√" + kotanaka
                End If
                kota2st = kotasita.ToString
            End If
            Dim itix, itiy, itiz As Integer
            Dim fkazu As Integer
            ' itiy serves as the left margin here: ruto is called with x 50 and y 40.
            itiy = 50

            ' ruto returns the width it used, and each later glyph is placed from the summed
            ' widths. For √18 the width is 38 + 2·27 + 10 = 102. That puts ÷ at x 152 and the
            ' second root at 207, and with √12 also 102 wide, = lands at 314.
            itix = ruto(itiy, 40, (fa1 * fa1 * fa2).ToString)
            ggb.DrawString("÷", fnbig, Brushes.Black, itix + itiy, 40)

            itiz = ruto(itix + itiy + 55, 40, (ba1 * ba1 * ba2).ToString)

            ggb.DrawString("=", fnbig, Brushes.Black, itix + itiz + 60 + itiy, 40)
            ' PictureBox1 now shows rutovas itself. monde and kurikaito both copy from it before
            ' drawing.
            PictureBox1.Image = rutovas

            kota2 = 1
            kotafu = 1

            TextBox1.Text = monpattern
            TextBox2.Text = fkazu
            ' uekai passes through 3 and ends at 2 below, so every new problem starts in fraction
            ' entry with focus in TextBox6, whatever mode the previous problem used.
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
            ' kaitomae shows the answer prompt, and monde then stamps the unanswered problem into
            ' the current sheet cell. After a check, reportmondai overwrites that cell with the
            ' answered version.
            kaitomae()
            monde()
            Me.BringToFront()
            If kaitohan = False And kaisetu = True Then monsu = monsu + 1
            kaitohan = False
            kaisetu = False
        End If
    End Sub

    ''' <summary>
    ''' Denominator box: only digits and Backspace are accepted as typed keys.
    ''' </summary>
    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        ''入力チェック
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Numerator box: typed characters are limited to digits and Backspace. The √ sign enters only
    ''' through the R key handler or Button7, which set Text directly and so bypass this filter.
    ''' </summary>
    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress
        ''入力チェック
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Each of these four routines replaces PictureBox3's image with a fresh 170 by 124 status
    ''' panel. kaitomae shows the answer prompt, kaitogosei the correct mark, kaitogomati the wrong
    ''' mark and tokikata the prompt to move on.
    ''' </summary>
    Sub kaitomae()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fn As System.Drawing.Font = New Font("Arial", 20)
        '矩形の塗りつぶし
        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("解答クリック", fn, Brushes.DimGray, 10, 65)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = bmp
    End Sub
    Sub kaitogosei()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)

        Dim fn As System.Drawing.Font = New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g.DrawString("正解", fn, Brushes.Violet, 16, 36)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = bmp
    End Sub
    ''' <summary>
    ''' An ellipse plus an inner rectangle give the yellow panel rounded sides behind the text.
    ''' </summary>
    Sub kaitogomati()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fn As System.Drawing.Font = New Font("Arial", 30)
        g.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g.DrawString("間違い", fn, Brushes.Gray, 16, 39)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = bmp
    End Sub
    Sub tokikata()
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim fn As System.Drawing.Font = New Font("Arial", 20)
        '矩形の塗りつぶし
        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", fn, Brushes.SlateGray, 13, 25)
        g.DrawString("　クリック", fn, Brushes.DimGray, 20, 65)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = bmp
    End Sub


    ''' <summary>
    ''' Stamps the current problem image into its cell of canvasall. monsu 1 to 10 fill the first
    ''' column top to bottom, 11 to 20 the second, and so on. For example, monsu 23 gives monsuy 3
    ''' and monsux 3, a 200 by 50 cell at x 500, y 100.
    ''' </summary>
    Sub monde()

        If kirokuhyouji = True Then
            Form92.Show()
        End If

        ''一の位と十の位に分ける
        monsuy = monsu Mod 10
        ' Mod gives 0 for 10, 20 and 30, which belong in the last row, hence the remap to 10.
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        '問題の画像
        Dim bmp As New Bitmap(PictureBox1.Image)
        ' bmp above is a copy of PictureBox1's image, so a problem must already be shown there.
        Dim g As Graphics = Graphics.FromImage(canvasall)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

        ''前の画像を残す------------------------------------
        If Form92.PictureBox1.Image IsNot Nothing Then
            ' Form92's image is normally canvasall itself, so it is copied to bmmaeno before being
            ' drawn back onto canvasall.
            Dim bmmaeno As New Bitmap(Form92.PictureBox1.Image)
            g.DrawImage(bmmaeno, 0, 0, Form92.PictureBox1.Width, Form92.PictureBox1.Height)
            bmmaeno.Dispose()
        End If

        ''縮小して記録表に描く
        g.DrawImage(bmp, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        bmp.Dispose()
        Form92.PictureBox1.Image = canvasall
    End Sub

    ''' <summary>
    ''' Toggles between single-box and fraction entry. bunseikirikae also clears every answer box.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Call bunseikirikae()
    End Sub

    ''' <summary>
    ''' Stamps the same cell as monde, but after kurikaito has painted the answer onto PictureBox1,
    ''' so the cell shows problem and answer. It then advances monsu, which is why a checked problem
    ''' needs no advance in Button1_Click.
    ''' </summary>
    Sub reportmondai()

        If kirokuhyouji = True Then
            Form92.Show()
        End If


        ''一の位と十の位に分ける

        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        '答え合わせ後の画像
        Dim bmp As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(canvasall)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

        ''前の画像を残す------------------------------------
        If Form92.PictureBox1.Image IsNot Nothing Then
            Dim bmmaeno As New Bitmap(Form92.PictureBox1.Image)
            g.DrawImage(bmmaeno, 0, 0, Form92.PictureBox1.Width, Form92.PictureBox1.Height)
            bmmaeno.Dispose()
        End If

        ''縮小して記録表に描く
        g.DrawImage(bmp, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        bmp.Dispose()
        Form92.PictureBox1.Image = canvasall
        monsu = monsu + 1
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        Call kurikaito()
    End Sub
    ''' <summary>
    ''' Gives up on the current problem. It shows the next-problem button, and when a problem is
    ''' displayed it opens Form93 and sets kaisetu so Button1_Click moves monsu past this cell. han
    ''' stays set, so Enter in an answer box can still run a check.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        Call tokikata()
        If PictureBox1.Image Is Nothing Then

        Else
            Form93.Show()
            kaisetu = True
            Form93.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Compares the typed answer with kota1st and kota2st for the current uekai mode. It counts a
    ''' correct answer in Label8 or a wrong one in Label13, recomputes Label10, echoes the typed
    ''' answer onto a copy of the problem image from x 450, and passes it on through reportmondai.
    ''' Empty input restores the buttons and returns with han still set, so the learner can try
    ''' again.
    ''' </summary>
    Sub kurikaito()
        ' Checks once per problem: han is set by Button1_Click and cleared below.
        If han = False Then Return
        Button2.Hide()
        Button1.Show()

        ' 答の表示
        Dim bmp2 As New Bitmap(PictureBox1.Image)
        ' bmp2 is a copy, so rutovas keeps the bare problem.
        Dim g2 As Graphics = Graphics.FromImage(bmp2)
        ''ペンオブジェクトを作成する
        '色と幅を指定
        If uekai = 3 Then
            ''入力がない場合
            If TextBox5.Text = "" Then


                Button1.Hide()
                Button2.Show()
                g2.Dispose()
                bmp2.Dispose()
                Return
            End If

            ' This is an exact string match with kota1st, so spaces or an unreduced form count as
            ' wrong. It holds only for an answer whose denominator is 1.
            If kota1st = TextBox5.Text And kota2st = "1" Then
                ' Colours the region right of the equals sign, where the answer is echoed.
                ' LightCyan marks a correct answer and yellow a wrong one on the saved thumbnail.
                g2.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                Call kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString()
            Else

                g2.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                Call kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString()
                ' With CheckBox1 ticked, a wrong answer opens the explanation form at once.
                If CheckBox1.Checked Then
                    Form93.Show()
                    Form93.Focus()
                End If
            End If
        End If
        If uekai = 2 Then

            ''入力がない場合
            If TextBox6.Text = "" Or TextBox7.Text = "" Then

                Button1.Hide()
                Button2.Show()
                g2.Dispose()
                bmp2.Dispose()
                Return
            End If


            ' In fraction entry TextBox7 is the numerator and TextBox6 the denominator. A typed
            ' denominator of 1 is judged wrong here; such answers match only in single-box entry.
            If kota1st = TextBox7.Text And kota2st = TextBox6.Text And TextBox6.Text <> "1" Then
                g2.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                Call kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString()
            Else

                g2.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                Call kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString()
                If CheckBox1.Checked Then
                    Form93.Show()
                    Form93.Focus()
                End If
            End If
        End If
        ' han is cleared only after a non-empty answer has been judged, so later Enter presses
        ' just move focus to Button1. The score is correct answers times 100 over problems shown,
        ' as a Double: 2 of 3 displays 66.66….
        han = False
        '成績計算
        Label10.Text = ((Integer.Parse(Label8.Text) * 100) / Integer.Parse(Label6.Text)).ToString

        ' These locals shadow the soto and maeato fields. Here soto is a pixel length and maeato a
        ' centring offset.
        Dim soto, yoko, maeato, maeato2 As Integer
        Dim maeg, atog As String
        ''-----------------

        If uekai = 3 Then
            ''ルートの位置
            maeato2 = TextBox5.Text.IndexOf("√")

            ' Each typed character is taken as 29 pixels wide from x 450, so the overbar starts
            ' just after the √. For example, "2√3" has √ at index 1, giving yoko 514, and atog "3"
            ' gets a bar 44 pixels long.
            yoko = maeato2 * 29 + 450 + 40 - 5
            If maeato2 = -1 Then
                g2.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)

            Else

                ' maeg keeps the √ itself, so the coefficient is drawn with it and only the
                ' radicand goes under the bar.
                maeg = TextBox5.Text.Substring(0, maeato2 + 1)
                atog = TextBox5.Text.Substring(maeato2 + 1)
                soto = atog.Length * 29 + 15

                g2.DrawString(maeg, fnt, Brushes.Black, 450, 40)
                g2.DrawLine(rutopen, yoko, 45, yoko + soto, 45)
                g2.DrawString(atog, fnt, Brushes.Black, yoko, 40)
            End If
        End If
        If uekai = 2 Then
            ''分子のルートの位置
            maeato2 = TextBox7.Text.IndexOf("√")

            ' Without a √ in the numerator, maeato2 is -1 and yoko is 456.
            yoko = maeato2 * 29 + 450 + 40 - 5
            If maeato2 = -1 Then
                ' The fraction bar spans the longer of the two lines at 29 pixels per character
                ' plus padding, and each line is centred on it. Example: 3 over 12 gives soto 68
                ' and a bar from 450 to 532. The numerator is offset (456 + 68 − 455 − 29)/2 = 20,
                ' and the denominator's 5.5 becomes 6 on assignment to Integer.
                If TextBox6.Text.Length > TextBox7.Text.Length Then
                    soto = TextBox6.Text.Length * 29 + 10
                Else
                    soto = TextBox7.Text.Length * 29 + 10
                End If
                g2.DrawLine(rutopen, 450, 68, yoko + soto + 8, 68)
                maeato = (yoko + soto - 455 - (TextBox7.Text.Length * 29)) / 2
                g2.DrawString(TextBox7.Text, fnt, Brushes.Black, 450 + maeato, 10)
                maeato = (yoko + soto - 455 - (TextBox6.Text.Length * 29)) / 2
                g2.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + maeato, 70)
            Else

                ' With a √, the bar length follows the numerator's radicand only, and the
                ' denominator is centred against that.
                maeg = TextBox7.Text.Substring(0, maeato2 + 1)
                atog = TextBox7.Text.Substring(maeato2 + 1)
                soto = atog.Length * 29 + 15

                g2.DrawString(maeg, fnt, Brushes.Black, 450, 10)
                g2.DrawLine(rutopen, yoko, 15, yoko + soto, 15)
                g2.DrawString(atog, fnt, Brushes.Black, yoko, 10)

                g2.DrawLine(rutopen, 450, 68, yoko + soto + 5, 68)
                maeato = (yoko + soto - 455 - (TextBox6.Text.Length * 29)) / 2
                g2.DrawString(TextBox6.Text, fnt, Brushes.Black, 450 + maeato, 70)
            End If
        End If


        g2.Dispose()
        ' The answered image replaces rutovas in PictureBox1, and reportmondai below copies it
        ' into the sheet.
        PictureBox1.Image = bmp2
        PictureBox1.BringToFront()

        ' Tells Button1_Click that monsu has already been advanced for this problem.
        kaitohan = True

        reportmondai()

    End Sub

    ''' <summary>
    ''' Enter runs a check only while han is set.
    ''' </summary>
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = True Then
                Call kurikaito()
            Else
                Button1.Focus()
            End If
        End If
        ' R appends √ and moves the caret to the end, while the KeyPress filter still blocks the
        ' letter itself. Label15 then sits over the box as a live overbar: it starts 29 pixels per
        ' character past x 500 and shrinks by the same amount, so "2√" gives left 558 and width
        ' 107.
        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text & "√"
            TextBox5.Select(TextBox5.Text.Length, 0)


            ''ルートの横線
            Label15.Width = 165 - (TextBox5.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 450 + 50 + (TextBox5.Text.Length * 29)
            Label15.BringToFront()
        End If
        ' The keypad / key switches mode, and focus then goes to the denominator box.
        If e.KeyCode = Keys.Divide Then
            Call bunseikirikae()
            TextBox6.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Hides the overbar once the √ is deleted. TextBox7_TextChanged does the same for the
    ''' numerator.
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
    ''' Inserts √ into whichever box uekai makes active. The overbar is placed at Top 137 for
    ''' TextBox5 and at Top 105 for TextBox7.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If uekai = 3 Then
            TextBox5.Focus()
            TextBox5.Text = TextBox5.Text & "√"
            TextBox5.Select(TextBox5.Text.Length, 0)
            Label15.Width = 165 - (TextBox5.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 450 + 50 + (TextBox5.Text.Length * 29)
            Label15.BringToFront()

        End If
        If uekai = 2 Then
            TextBox7.Focus()
            TextBox7.Text = TextBox7.Text & "√"
            TextBox7.Select(TextBox7.Text.Length, 0)
            Label15.Width = 165 - (TextBox7.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 105

            Label15.Left = 450 + 50 + (TextBox7.Text.Length * 29)
            Label15.BringToFront()

        End If

    End Sub

    ''' <summary>
    ''' Keypad keys act as shortcuts while typing a fraction. / switches mode and * jumps to the
    ''' numerator. + flips kotafugo between "+" and "" on successive presses, tracked by
    ''' kotafugokai, and − sets it to "-"; both force uekai to 2.
    ''' </summary>
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = True Then
                Call kurikaito()
            Else
                Button1.Focus()
            End If

        End If
        If e.KeyCode = Keys.Divide Then
            Call bunseikirikae()
        End If
        If e.KeyCode = Keys.Multiply Then
            TextBox7.Focus()
        End If
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai Then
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
    ''' Works like TextBox6_KeyDown, with * jumping back to the denominator. It adds the R shortcut
    ''' for √ as TextBox5 does, placing the overbar on the numerator's row.
    ''' </summary>
    Private Sub TextBox7_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            If han = True Then
                Call kurikaito()
            Else

                Button1.Focus()
            End If
        End If
        If e.KeyCode = Keys.Divide Then
            Call bunseikirikae()
        End If
        If e.KeyCode = Keys.Multiply Then
            TextBox6.Focus()
        End If
        If e.KeyCode = Keys.Add Then
            uekai = 2
            If kotafugokai Then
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
            TextBox7.Text = TextBox7.Text & "√"

            TextBox7.Select(TextBox7.Text.Length, 0)


            ''ルートの横線
            Label15.Width = 165 - (TextBox7.Text.Length * 29)
            Label15.Height = 4
            Label15.Top = 105

            Label15.Left = 450 + 50 + (TextBox7.Text.Length * 29)
            Label15.BringToFront()

        End If

    End Sub

    ''' <summary>
    ''' The single-box filter also lets '-' and '.' through besides digits and Backspace.
    ''' </summary>
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        ''入力チェック
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Cycles uekai between 2 and 3; a value of 1 also lands on 2. Either way all three answer
    ''' boxes are cleared, so switching discards what was typed. Mode 2 brings the fraction boxes
    ''' forward, and mode 3 brings TextBox5 forward.
    ''' </summary>
    Sub bunseikirikae()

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
    ''' Closing this form also closes the record and explanation forms and the other listed forms.
    ''' </summary>
    Private Sub Form91_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form92.Close()
        Form93.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
        Form17.Close()
        Form64.Close()

    End Sub
    ''入力の説明
    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        ' Explains the keypad shortcuts handled in the key-down handlers: / switches modes, *
        ' moves between numerator and denominator, and + and − set the sign.
        MessageBox.Show(
            "カーソルがTextBox内にあるとき" & Chr(10) & Chr(10) &
            "　分数と整数の切替えは，「/」でも切替えができます。" & Chr(10) & Chr(10) &
            "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & Chr(10) & Chr(10) &
            "　分数の符号の切替えは，「+-」でもできます。",
            "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Enter on the next-problem button also calls kurikaito, which returns at once unless han is
    ''' still set.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call kurikaito()
        End If
    End Sub
    ''文字の数を数える
    Public Function countchar(ss As String, ssc As String) As Integer
        Dim rtn As String
        Dim len_ori, len_rtn As Integer
        ' Counts occurrences by the length lost when every ssc is removed. For example, "2×3×4"
        ' with "×" gives 5 − 3 = 2. A multi-character ssc would yield its length times the count.
        rtn = ss.Replace(ssc, "")
        len_ori = ss.Length
        len_rtn = rtn.Length
        countchar = len_ori - len_rtn
    End Function
    ''式の表示幅
    Public Function dotsu(sss As String) As Integer
        ' Estimates an expression's pixel width. ×, ÷ and full-width ＋ count 31, ASCII -, ( and )
        ' count 18, half-width spaces 15, full-width spaces 40 and every other character 30, plus
        ' 7. Example: "(-3)×2" has one operator, three symbols and two digits, giving 60 + 31 + 54
        ' + 7 = 152.
        Dim kakeru, waru, plus, minus, kakko1, kakko2, hankaku As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        Dim enzan As Integer = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2
        hankaku = countchar(sss, " ")
        Dim zenkaku As Integer = countchar(sss, "　")
        Dim mozisu As Integer = sss.Length - enzan - kigou - hankaku - zenkaku
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function
    ''符号付√の２乗
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer

        ''なにもなくても位置を返す
        If sn = "" Then
            Return 0
        End If
        ''負の数の時は括弧をつける
        Dim sn2 As String
        Dim fk As Object
        ' Negative values are wrapped as (-sn). fk shifts the exponent and overbar 14 right for a
        ' plain value and 4 left with parentheses. Example: sn "3" with fugo −1 gives "(-3)", an
        ' exponent at 27·4 + 38 − 8 − 4 = 134, and a returned width of 38 + 108 + 11 − 4 = 153.
        If fugo = -1 Then
            sn2 = "(-" + sn + ")"
            fk = -4
        Else
            sn2 = sn
            fk = 14
        End If
        ' Like the other one-line helpers, this clears mgaa and draws at 27 pixels per character
        ' after a 38-pixel root sign. It then stamps mgaa onto rutovas at (itix, itiy) and returns
        ' the width used. An empty sn returns 0 above without drawing.
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)

        g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 38 - 8 + fk, 6)

        g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + fk, 5)


        ggb.DrawImage(mgaa, itix, itiy)

        Dim ii As Integer
        ii = 38 + (27 * sn2.Length) + 11 + fk

        Return ii

    End Function
    ''√/√（２行）
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        ' Draws √usn over √ssn on the tall scratch bitmap and returns 38 + 27 × the longer length
        ' + 20. If either string is empty it returns 0 without drawing.
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        '長い方に合わせる
        Dim sn3, i2 As Integer
        Dim sn4 As String
        If usn.Length > ssn.Length Then
            sn4 = usn
        Else
            sn4 = ssn
        End If
        ' The shorter line is shifted right by half the length difference. For example, 12 over 3
        ' gives 13.5, stored as 14 in the Integer.
        sn3 = (Math.Abs(usn.Length - ssn.Length) * 27 / 2)

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then

            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, (27 * usn.Length) + 20 + 38, 5)

            gb.DrawString("√", fnbig, Brushes.Black, sn3, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, sn3 + 38, 56)

            gb.DrawLine(rutopen, 38 + sn3, 60, (27 * ssn.Length) + 20 + 38 + sn3, 60)

        Else

            gb.DrawString("√", fnbig, Brushes.Black, sn3, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, sn3 + 38, 1)

            gb.DrawLine(rutopen, 38 + sn3, 5, (27 * usn.Length) + 20 + 38 + sn3, 5)


            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)

            gb.DrawLine(rutopen, 38, 60, (27 * ssn.Length) + 20 + 38, 60)

        End If
        ''分数の横線
        gb.DrawLine(rutopen, 5, 53, (27 * sn4.Length) + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)

        i2 = 38 + (27 * sn4.Length) + 20

        Return i2

    End Function
    ''√の中の積
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        ' Draws √ssn with a superscript 2 when sisu > 1, then ×nsn under the same overbar. fk
        ' places the × after the exponent (22) or directly after ssn (0). An empty nsn sets fk to
        ' −10, replacing the exponent shift. Example: ssn "5", nsn "3", sisu 2 returns 38 + 54 +
        ' 34 + 22 + 27 = 175.
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim ii As Integer
        Dim fk As Integer
        ''指数
        If sisu > 1 Then
            fk = 22
            g.DrawString("2", fnsisu, Brushes.Black, (27 * ssn.Length + 38 + 7), 6)
        Else
            fk = 0
        End If

        ''掛ける数
        Dim sn2 As String
        If nsn = "" Then
            sn2 = ""
            fk = -10
        Else
            sn2 = "×" + nsn
        End If
        g.DrawString(sn2, fnbig, Brushes.Black, 27 * ssn.Length + 38 + fk, 0)
        g.DrawLine(rutopen, 38, 5, (27 * sn2.Length) + 82 + fk + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        ii = 38 + (27 * sn2.Length) + 34 + fk + 27 * ssn.Length

        Return ii

    End Function
    ''√の中の積（指数付き）
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        ''なにもなくても位置を返す
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim sn2 As String
        ' Both factors form one radicand, and sisu > 1 adds a superscript 2, with fk 7 widening
        ' both the bar and the result. Example: "2" and "3" give "2×3" and, without an exponent, a
        ' width of 38 + 81 + 38 = 157.
        sn2 = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)

        Dim ii, fk As Integer
        ''指数
        If sisu > 1 Then
            fk = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 20 + 38 + 7 + fk, 6)
        Else
            fk = 0
        End If

        g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + 28 + fk, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        ii = 38 + (27 * sn2.Length) + 10 + 18 + 10 + fk
        Return ii

    End Function
    ''' <summary>
    ''' Draws a plain √sn, the piece used for the problem itself. The width is 38 + 27·length + 10,
    ''' so "18" gives 102. An empty sn returns 0 with nothing drawn.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        ''なにもなくても位置を返す
        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 38 + 20, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        Dim ii As Integer
        ii = 38 + (27 * sn.Length) + 10


        Return ii

    End Function
    ''' <summary>
    ''' Draws (√sn) or (−√sn), with an optional integer exponent after the closing parenthesis. ifk
    ''' 30 makes room for the minus sign. The result is set through the function name before mgaa is
    ''' stamped. For example, sn "7", positive, with sisu 1, gives 38 + 27 + 45 = 110.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        ''なにもなくても位置を返す
        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        Dim ifk As Integer
        ' 符号
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            ifk = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            ifk = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + ifk, 0)
        g.DrawLine(rutopen, 38 + 20 + ifk, 5, 27 * sn.Length + 73 + ifk, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + (27 * sn.Length) + 32 + ifk, 0)

        ' 指数
        If sisu > 1 Then

            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + (27 * sn.Length) + 55 + ifk, 0)
            rutokakko = 38 + (27 * sn.Length) + 65 + ifk

        Else
            rutokakko = 38 + (27 * sn.Length) + 45 + ifk
        End If
        ggb.DrawImage(mgaa, itix, itiy)

    End Function
    ''' <summary>
    ''' Draws a root over a whole fraction. The √ glyph in mgaa is stretched to double height onto
    ''' mgbb, its short overbar is whited out, and a new one is drawn across the longer of usn and
    ''' ssn. Because g first whites all of mgaa, the stretch also clears all of mgbb. Only both
    ''' strings empty returns 0.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim sn4 As String
        If usn.Length > ssn.Length Then
            sn4 = usn
        Else
            sn4 = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        '√の上を白で消す
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)

        gb.DrawLine(rutopen, 35, 5, (27 * sn4.Length) + 20 + 38, 5)
        ''分数の横線
        gb.DrawLine(rutopen, 40, 54, (27 * sn4.Length) + 20 + 35, 54)

        Dim kazuc As Integer
        ' kazuc centres the shorter number by half the length difference. For example, 10 over 3
        ' shifts the 3 by 13.5, stored as 14.
        kazuc = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then

            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kazuc, 50)

        Else
            gb.DrawString(usn, fnbig, Brushes.Black, kazuc + 38, 3)
            ''長い数に合わせる
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If


        ggb.DrawImage(mgbb, itix, itiy)
        rutobun = (sn4.Length * 27) + 38 + 15

    End Function
    ''' <summary>
    ''' Parenthesised form of rutobun with an optional minus and exponent. The parentheses are drawn
    ''' into mgaa and stretched with the root. The minus is drawn on mgbb after the stretch, so it
    ''' keeps normal size. ifk is 30 for a negative value and −2 otherwise. A positive two-digit sn4
    ''' with sisu 1 returns 38 + 54 + 53 − 2 = 143.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim sn4 As String
        Dim ifk, kazuc, ipo As Integer
        If usn.Length > ssn.Length Then
            sn4 = usn
        Else
            sn4 = ssn
        End If


        If ssn = "" And usn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            ifk = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            ifk = -2
        End If

        ipo = 38 + (27 * sn4.Length) + 17 + 20 + ifk
        g.DrawString(")", fnbig, Brushes.Black, ipo, 0)

        gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 56 + ifk, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + ifk, 5, (sn4.Length * 27) + 78 + ifk, 5)
        ''分数の横線
        gb.DrawLine(rutopen, 60 + ifk, 54, (sn4.Length * 27) + 75 + ifk, 54)
        ''------------
        kazuc = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then

            gb.DrawString(usn, fnbig, Brushes.Black, 58 + ifk, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + kazuc + ifk, 50)

        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + kazuc + ifk, 3)
            ''長い数に合わせる
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + ifk, 50)
        End If

        If sisu > 1 Then

            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + (27 * sn4.Length) + 55 + ifk, 0)
            rutobunkakko = 38 + (27 * sn4.Length) + 60 + ifk

        Else
            rutobunkakko = 38 + (27 * sn4.Length) + 53 + ifk
        End If

        ggb.DrawImage(mgbb, itix, itiy)

    End Function
    ''' <summary>
    ''' Draws a coefficient times a root over another such pair: musn and usn form the numerator,
    ''' mssn and ssn the denominator. A factor of 1 is dropped. Coefficient 1 with radicand 3 shows
    ''' √3, coefficient 2 with radicand 1 shows 2, and both equal to 1 shows 1.
    ''' </summary>
    Function rutobun3(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        ''係数とルートの中が１の時は省く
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
        ''長い方に合わせる
        Dim sn3m As Integer


        Dim sn4 As String
        ' Line length counts coefficient plus radicand characters. The shorter line is shifted by
        ' half the difference at 27 pixels per character.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            sn4 = usn + musn
        Else
            sn4 = ssn + mssn
        End If
        sn3m = (Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2)

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        '２行
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            If usn = "" Then
                Dim itix2 As Integer
                ' With no radicand, the coefficient alone is centred across the bar. For a
                ' three-character longer line and coefficient "2", this gives (81 + 63 − 27)/2 =
                ' 58.5, stored as 58.
                itix2 = (((27 * sn4.Length) + 20 + 38 + 5) - (27 * musn.Length)) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itix2, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)

                gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, (musn.Length * 27) + 38, 1)
                gb.DrawLine(rutopen, 38 + (musn.Length * 27), 5, (27 * usn.Length) + 20 + 38 + (musn.Length * 27), 5)

            End If
            If ssn = "" Then
                Dim itix2 As Integer
                itix2 = (((27 * sn4.Length) + 20 + 38 + 5) - (27 * mssn.Length)) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itix2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, sn3m, 55)
                gb.DrawString("√", fnbig, Brushes.Black, sn3m + (mssn.Length * 27), 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, sn3m + 38 + (mssn.Length * 27), 56)
                gb.DrawLine(rutopen, 38 + sn3m + (mssn.Length * 27), 60, (27 * ssn.Length) + 20 + 38 + sn3m + (mssn.Length * 27), 60)
            End If
        Else
            If usn = "" Then
                Dim itix2 As Integer
                itix2 = (((27 * sn4.Length) + 20 + 38 + 5) - (27 * musn.Length)) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itix2, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, sn3m, 0)
                gb.DrawString("√", fnbig, Brushes.Black, sn3m + (musn.Length * 27), 0)
                gb.DrawString(usn, fnbig, Brushes.Black, sn3m + 38 + (musn.Length * 27), 1)
                gb.DrawLine(rutopen, 38 + sn3m + (musn.Length * 27), 5, (27 * usn.Length) + 20 + 38 + sn3m + (musn.Length * 27), 5)
            End If
            If ssn = "" Then
                Dim itix2 As Integer
                itix2 = (((27 * sn4.Length) + 20 + 38 + 5) - (27 * mssn.Length)) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itix2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
                gb.DrawString("√", fnbig, Brushes.Black, (mssn.Length * 27), 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, (mssn.Length * 27) + 38, 56)
                gb.DrawLine(rutopen, (mssn.Length * 27) + 38, 60, (27 * ssn.Length) + 20 + 38 + (mssn.Length * 27), 60)
            End If

        End If
        gb.DrawLine(rutopen, 5, 53, (27 * sn4.Length) + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)

        ' The returned width matches rutobun2's: 38 + 27 × the longer line + 20.
        rutobun3 = 38 + (27 * sn4.Length) + 20


    End Function

End Class
