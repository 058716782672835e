' Runs a square-root practice drill. Button1_Click picks one of seven problem layouts, using
' primes drawn with uneven odds through sosuform, draws the expression onto rutovas with the ruto*
' helpers and stores the expected answer text in kota1st. Each helper renders into a shared
' scratch bitmap, copies it onto rutovas and returns its pixel width, so the caller can place the
' next symbol to its right. kurikaito compares the typed answer with kota1st as plain text, paints
' the answer and a verdict badge, updates the score labels and calls reportmondai to copy the
' result into one cell of the 30-cell record sheet shown on Form12. The flags han, kaitohan and
' kaisetu link these steps, so each problem is graded at most once and its record cell is advanced
' once, whether it was graded or only had its solution shown.
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class Form11

    ''' <summary>
    ''' fa1, ba1 and fa2 hold the primes drawn for the current problem. monsu is the 1-based record
    ''' cell, from 1 to 30, that the next report goes to, and monsux and monsuy are its column and
    ''' row.
    ''' </summary>
    Public fa1, ba1, fa2, monsu, monsux, monsuy, uekai As Integer
    ''' <summary>
    ''' kota1st is the expected answer, compared character for character with TextBox5, for example
    ''' "√15", "7" or "3√5". f1, b1 and f2 are the primes as text for drawing.
    ''' </summary>
    Public kotafugo, fugof, fugob, f1, b1, f2, kota1st As String
    ''' <summary>
    ''' zenkai keeps the previous pick so the next problem can reroll once on a repeat. Pattern 1
    ''' stores a sosu index in it and patterns 2 to 5 store a prime.
    ''' </summary>
    Public fugofa, fugoba, kota1, kota2, kotafu, kotafugoa, fukai, yaku, zenkai As Integer
    ''' <summary>
    ''' Record sheet. Its size is taken from Form12.PictureBox1 when this form is created, and cells
    ''' are 200x50 at a 250x50 pitch, ten rows per column.
    ''' </summary>
    Public canvasall As New Bitmap(Form12.PictureBox1.Width, Form12.PictureBox1.Height)
    ''' <summary>
    ''' kirokuhyouji tracks whether the record window is shown. han is True from problem display
    ''' until an answer is graded.
    ''' </summary>
    Public kirokuhyouji, han As Boolean
    Public sspeed As Integer
    ''' <summary>
    ''' kaitohan marks the current problem as graded, and kaisetu marks that its solution window was
    ''' opened. Button1_Click reads both to decide whether to advance monsu before resetting them.
    ''' </summary>
    Public kaitohan, kaisetu As Boolean
    ''' <summary>
    ''' Holds which of the seven layouts Button1_Click chose, from 1 to 7.
    ''' </summary>
    Public monpattern As Integer
    Public sisu1, sisu2, maeato As Integer
    Public kotafugokai As Boolean  '答えが負の時Trueにする

    Public canvas As New Bitmap(631, 130)
    Public gg As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Problem canvas shown in PictureBox1. Each helper copies its whole white scratch image here,
    ''' so anything already drawn to the right of the helper's x position is painted over. Callers
    ''' therefore draw strictly left to right: a radical, then its × or =, then the next radical.
    ''' </summary>
    Dim rutovas As New Bitmap(631, 130)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)

    ''' <summary>
    ''' Scratch image for one-line radicals. ruto, rutonaka2, rutosoto, rutosoto2 and rutokakko
    ''' clear it and draw at its origin, and rutobun and rutobunkakko stretch it to double height.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)  'ルートの前
    Dim g As Graphics = Graphics.FromImage(mgaa)


    ''' <summary>
    ''' Scratch image for two-line fraction radicals, copied onto rutovas by rutobun2, rutobun and
    ''' rutobunkakko.
    ''' </summary>
    Dim mgbb As New Bitmap(350, 160)  '分数の計算
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' The helpers space fnbig text at 27 pixels per character, and rutopen draws every overbar and
    ''' fraction bar.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)

    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)  'フォント設定
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)  'フォント設定

    ''' <summary>
    ''' sosu maps indices 2 to 26 to the first 25 primes, which are filled in Button1_Click. Entries
    ''' 0 and 1 are never set and stay 0. fatai carries sosuform's result.
    ''' </summary>
    Dim sosu(0 To 26), fatai As Integer
    Dim rnd As New Random()

    ''' <summary>
    ''' Sets the starting state: record window on, first record cell 1, and the √ overbar label
    ''' collapsed. han starts False, so kurikaito does nothing until a problem is drawn.
    ''' </summary>
    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load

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

        Label15.Width = 0  '√入力開始線 四角を0
        Label15.SendToBack()  '後ろへ

    End Sub

    ''' <summary>
    ''' Toggles the record window and flips the button caption to the opposite action.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If Not kirokuhyouji Then  '記録非表示の時True
            kirokuhyouji = True
            Button3.Text = "記録非表示"

        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form12.Hide()
        End If

        ' Showing the window again also reassigns canvasall to its picture box.
        If kirokuhyouji Then
            Form12.Show()
            Form12.PictureBox1.Image = canvasall
        End If

    End Sub

    ''' <summary>
    ''' Returns a sosu index from a random n in 0 to hani−1, weighted toward small primes: n from 0
    ''' to 10 gives index 2 (prime 2), 11 to 20 gives index 3, and higher indices get two to four
    ''' values of n each. hani sets the highest index reachable: 43 reaches 6 (prime 11), 52 reaches
    ''' 9, 98 reaches 24 and 104 reaches 26.
    ''' </summary>
    Function sosuform(hani As Integer) As Integer

        If hani > 104 Then  '素数範囲がOverした時
            sosuform = 2
            Return sosuform
        End If

        ' Example: n = 45 falls in 44 To 46, so fatai = 7 and the caller reads sosu(7) = 13.
        Dim n As Integer = rnd.Next(0, hani)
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

        sosuform = fatai
    End Function

    ''' <summary>
    ''' Builds the next problem. It checks the 30-cell limit, resets per-problem state, draws the
    ''' expression into rutovas and sets kota1st. Then it shows the answer prompt and records the
    ''' ungraded problem with monde.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim lft, minx, sosuban2, t, sosuban1, hyousuu As Integer  '算数算出用


        ' A problem whose solution was shown without grading never ran reportmondai, so its record
        ' cell is advanced here instead, before the limit below is checked.
        If Not kaitohan And kaisetu Then
            monsu += 1
        End If
        kaitohan = False
        kaisetu = False

        ' All thirty record cells are used; past that Form18 is shown and no problem is drawn.
        If monsu > 30 Then
            Form18.Show()
            Form18.BringToFront()
            Exit Sub
        End If
        ' Arms grading for this problem; kurikaito clears han once an answer is graded.
        han = True
        Button2.Show()

        ' Label6 counts the problems shown and is the divisor of the accuracy in kurikaito.
        Label6.Text = CInt(Label6.Text) + 1

        TextBox5.Text = ""
        Button1.Text = "次の問題"
        ' Button1 reappears only from kurikaito or Button6_Click_1, so a new problem can't be
        ' requested before one of them runs.
        Button1.Hide()
        ' Closes the solution window left from the previous problem.
        Form13.Close()

        fukai = 1
        uekai = 1
        kotafugo = ""
        kotafugoa = 1

        ' Indices 2 to 26 receive the first 25 primes; sosuform returns indices into this table.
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

        Dim rnd2 As New Random()
        PictureBox1.BringToFront()
        ' Wipes the previous problem before the new one is drawn.
        ggb.FillRectangle(Brushes.White, 0, 0, 594, 130)

        Dim sosuban3, wj As Integer
        ' wj runs from 0 to 14: values 0 to 7 (8 in 15) give pattern 1, 8 and 9 give pattern 2 or
        ' 3, 10 to 13 give patterns 4 to 6, and 14 gives pattern 7.
        wj = rnd2.Next(0, 15)

        Select Case wj
            Case 0 To 7  'ルート×ルート
                monpattern = 1  '問題パターン
                ' The first index reaches up to 24 and the second only up to 6, which keeps
                ' products small. The first index is rerolled once if it equals the previous
                ' problem's index.
                sosuban1 = sosuform(98)
                If zenkai = sosuban1 Then
                    sosuban1 = sosuform(98)
                End If
                sosuban2 = sosuform(43)

                ' Bumping the second index keeps the two primes distinct, so their product is
                ' never a perfect square.
                If sosuban1 = sosuban2 Then
                    sosuban2 += 1
                End If

                fa1 = sosu(sosuban1)
                ba1 = sosu(sosuban2)

                f1 = fa1.ToString
                b1 = ba1.ToString

                ' Trace for 5 and 3: ruto at x 100 returns 75, so × goes at 175. √3 goes at 225
                ' and returns 75, so = goes at 75+75+80+100 = 330. kota1 = 15 gives the answer
                ' "√15".
                lft = 100
                minx = ruto(lft, 40, f1)
                ggb.DrawString("×", fnt, Brushes.Black, minx + lft, 40)
                t = ruto(minx + 50 + lft, 40, b1)

                ggb.DrawString("=", fnbig, Brushes.Black, minx + t + 80 + lft, 40)
                kota1 = fa1 * ba1
                kota1st = "√" + kota1.ToString
                zenkai = sosuban1


            Case 8 To 9  '√＝
                ' Half the time the problem is (√p)², otherwise (−√p)²; both have the answer p.
                If rnd.Next(0, 10) < 5 Then
                    monpattern = 2  '問題パターン
                    fa1 = sosu(sosuform(104))
                    If zenkai = fa1 Then
                        fa1 = sosuform(98)
                    End If
                    f1 = fa1.ToString

                    lft = 100
                    ' rutokakko with sign 0 and exponent 2 draws (√p)² and returns its width,
                    ' which is where = is placed.
                    minx = rutokakko(lft, 40, 0, fa1, 2)
                    ggb.DrawString("=", fnbig, Brushes.Black, minx + lft, 40)
                    kota1 = fa1
                    kota1st = kota1.ToString
                    zenkai = fa1
                Else
                    monpattern = 3  '問題パターン
                    fa1 = sosu(sosuform(104))
                    If zenkai = fa1 Then
                        fa1 = sosuform(98)
                    End If

                    f1 = fa1.ToString

                    lft = 100
                    ' Sign −1 adds the minus inside the parentheses; the answer is still the
                    ' positive p.
                    minx = rutokakko(lft, 40, -1, fa1, 2)
                    ggb.DrawString("=", fnbig, Brushes.Black, minx + lft, 40)
                    kota1 = fa1
                    kota1st = kota1.ToString
                    zenkai = fa1
                End If

            Case 10 To 13  '√×　×√

                ' Half the time the problem is √(p²). The rest splits 4 in 7 for √((−p)²) and 3 in
                ' 7 for (√a)²×√b.
                If rnd.Next(0, 10) < 5 Then
                    monpattern = 4  '問題パターン
                    fa1 = sosu(sosuform(104))
                    If zenkai = fa1 Then
                        fa1 = sosuform(98)
                    End If
                    f1 = fa1.ToString

                    lft = 100
                    ' rutonaka2 draws p under the root with a superscript 2; the answer is p.
                    minx = rutonaka2(lft, 40, 0, fa1)
                    ggb.DrawString("=", fnbig, Brushes.Black, minx + lft, 40)
                    kota1 = fa1
                    kota1st = kota1.ToString
                    zenkai = fa1
                Else
                    If rnd2.Next(0, 7) < 4 Then
                        monpattern = 5  '問題パターン

                        fa1 = sosu(sosuform(104))
                        If zenkai = fa1 Then
                            fa1 = sosuform(98)
                        End If
                        f1 = fa1.ToString

                        lft = 100
                        ' Sign −1 writes (-p) under the root; the answer stays the positive p.
                        minx = rutonaka2(lft, 40, -1, fa1)
                        ggb.DrawString("=", fnbig, Brushes.Black, minx + lft, 40)
                        kota1 = fa1
                        kota1st = kota1.ToString
                        zenkai = fa1
                    Else
                        monpattern = 6  '問題パターン  n√×m√
                        ' a comes from indices up to 9 (primes up to 23) and b from indices up to
                        ' 24. lft is never set in this branch, so drawing starts at x 0.
                        fa1 = sosu(sosuform(52))
                        ba1 = sosu(sosuform(98))

                        f1 = fa1.ToString
                        b1 = ba1.ToString

                        minx = rutokakko(lft, 40, 0, fa1, 2)
                        ggb.DrawString("×", fnt, Brushes.Black, minx + lft, 40)

                        t = ruto(minx + 50 + lft, 40, b1)
                        ggb.DrawString("=", fnbig, Brushes.Black, minx + t + 80 + lft, 40)

                        ' (√a)² reduces to a, so the answer is written as a√b. For example, a = 3
                        ' and b = 5 give "3√5".
                        kota1st = fa1.ToString + "√" + ba1.ToString
                    End If

                End If


            Case Is = 14  'ルート×ルート×ルート

                ' Pattern 7: the product of three roots, with indices drawn from 2 to 6 and
                ' separated below.
                monpattern = 7  '問題パターン
                sosuban1 = sosuform(43)
                sosuban2 = sosuform(43)
                ' All three come from indices 2 to 6. The bumps below can push an index to 7 or 8, or
                ' sosuban2 down to 1, whose sosu is 0.
                sosuban3 = sosuform(43)  '重複チェック
                lft = 0

                ' The three checks shift equal indices apart. Example: 3, 3, 3 becomes 3, 4, 5,
                ' which gives primes 3, 5 and 7 and the answer "√105". 2, 3, 3 becomes 2, 4, 3,
                ' which gives "√30".
                If sosuban1 = sosuban2 Then  '重複を防ぐ
                    sosuban2 += 1
                End If

                If sosuban1 = sosuban3 Then  '重複を防ぐ
                    sosuban3 += 2
                End If

                If sosuban3 = sosuban2 Then  '重複を防ぐ
                    sosuban2 -= 1
                    If sosuban2 = sosuban1 Then
                        sosuban2 += 2
                    End If
                End If

                fa1 = sosu(sosuban1)
                ba1 = sosu(sosuban2)
                fa2 = sosu(sosuban3)

                f1 = fa1.ToString
                b1 = ba1.ToString
                f2 = fa2.ToString

                ' Same left-to-right layout as pattern 1, with a second × placed 50 pixels after
                ' the middle radical.
                minx = ruto(lft, 40, fa1)
                ggb.DrawString("×", fnt, Brushes.Black, minx + lft, 40)
                t = ruto(minx + 50 + lft, 40, b1)
                ggb.DrawString("×", fnt, Brushes.Black, minx + t + lft + 50, 40)
                hyousuu = ruto(minx + t + 100 + lft, 40, f2)
                ggb.DrawString("=", fnbig, Brushes.Black, minx + t + hyousuu + 130 + lft, 40)
                ' A product of 0 is stored as the answer "0" instead of "√0".
                If fa1 * ba1 * fa2 = 0 Then
                    kota1st = "0"
                Else
                    kota1st = "√" + (fa1 * ba1 * fa2).ToString
                End If

        End Select

        PictureBox1.Image = rutovas
        kota2 = 1
        kotafu = 1

        ' These hidden boxes receive sosu indices, not primes. sosuban1 and sosuban2 stay 0 for
        ' patterns 2 to 6.
        TextBox1.Text = sosuban1
        TextBox2.Text = sosuban2
        ' kurikaito compares an answer only when uekai is 3.
        uekai = 3
        fukai = 1
        PictureBox2.BringToFront()
        TextBox5.BringToFront()
        TextBox5.Focus()
        TextBox5.Focus()
        ' Shows the answer prompt in PictureBox3 and writes the ungraded problem into record cell
        ' monsu. reportmondai later overwrites the same cell with the graded image.
        kaitomae()
        monde()
        Me.BringToFront()
        If Not kaitohan And kaisetu Then
            monsu += 1
        End If
        kaitohan = False
        kaisetu = False

    End Sub

    ''' <summary>
    ''' Accepts digits and backspace only; any other key is swallowed by marking it handled.
    ''' </summary>
    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Not ((e.KeyChar >= "0"c) AndAlso (e.KeyChar <= "9"c)) Then
            e.Handled = True
        End If

        If e.KeyChar = Chr(Keys.Back) Then
            e.Handled = False
        End If

    End Sub

    ''' <summary>
    ''' Same digit-and-backspace filter as TextBox6_KeyPress.
    ''' </summary>
    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs)

        If Not ((e.KeyChar >= "0"c) AndAlso (e.KeyChar <= "9"c)) Then
            e.Handled = True
        End If
        If e.KeyChar = Chr(Keys.Back) Then
            e.Handled = False
        End If

    End Sub

    ''' <summary>
    ''' Paints the answer prompt into a fresh bitmap sized to PictureBox3. kaitogosei, kaitogomati
    ''' and tokikata follow the same steps for the correct, wrong and next-problem badges.
    ''' </summary>
    Sub kaitomae()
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

    ''' <summary>
    ''' Badge shown by kurikaito when the answer matches.
    ''' </summary>
    Sub kaitogosei()
        Dim p20 As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim g As Graphics = Graphics.FromImage(p20)

        Dim fn As New Font("Arial", 40, FontStyle.Bold)
        g.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)

        g.DrawString("正解", fn, Brushes.Violet, 16, 36)
        g.Dispose()
        fn.Dispose()
        PictureBox3.Image = p20

    End Sub
    ''' <summary>
    ''' Badge for a wrong answer; an ellipse plus an inset rectangle give a rounded box.
    ''' </summary>
    Sub kaitogomati()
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

    ''' <summary>
    ''' Prompt shown when the solution window is opened instead of answering.
    ''' </summary>
    Sub tokikata()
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


    ''' <summary>
    ''' Writes the current problem image into record cell monsu without advancing monsu. The column
    ''' is Ceiling(monsu / 10) and the row is monsu Mod 10, with 0 read as 10. So monsu = 13 gives
    ''' column 2, row 3, which is x 250 and y 100, scaled to 200x50.
    ''' </summary>
    Sub monde()

        If kirokuhyouji Then
            Form12.Show()
        End If

        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(canvasall)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Ceiling(monsu / 10)

        ' Redraws whatever the record box shows onto canvasall first, stretched to the box size,
        ' then adds the new cell.
        If Not Form12.PictureBox1.Image Is Nothing Then
            Dim p1 As New Bitmap(Form12.PictureBox1.Image)
            g.DrawImage(p1, 0, 0, Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            p1.Dispose()
        End If

        g.DrawImage(p, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        p.Dispose()
        Form12.PictureBox1.Image = canvasall
    End Sub

    ''' <summary>
    ''' Same drawing as monde, but it is called after grading, so the cell shows the typed answer
    ''' and its tint. Afterwards monsu moves on to the next cell.
    ''' </summary>
    Sub reportmondai()

        If kirokuhyouji Then
            Form12.Show()
        End If

        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(canvasall)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Ceiling(monsu / 10)

        If Not Form12.PictureBox1.Image Is Nothing Then
            Dim p1 As New Bitmap(Form12.PictureBox1.Image)
            g.DrawImage(p1, 0, 0, Form12.PictureBox1.Width, Form12.PictureBox1.Height)
            p1.Dispose()
        End If

        g.DrawImage(p, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        g.Dispose()
        p.Dispose()
        Form12.PictureBox1.Image = canvasall
        ' A graded problem advances monsu only here. Button1_Click advances it for problems whose
        ' solution was opened without grading.
        monsu += 1

    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        kurikaito()
    End Sub

    ''' <summary>
    ''' Opens the solution instead of grading. Button2 is hidden, Button1 is offered, and kaisetu is
    ''' set so the next Button1_Click advances monsu itself.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        tokikata()
        ' With no problem drawn yet, the prompt changes but no solution window opens and kaisetu
        ' stays False.
        If PictureBox1.Image Is Nothing Then
            Exit Sub
        End If
        Form13.Show()
        kaisetu = True
        Form13.Focus()

    End Sub

    ''' <summary>
    ''' Grades TextBox5 against kota1st and draws the answer beside the problem on a copy of
    ''' PictureBox1's image. It then shows the verdict badge, updates the counts and records the
    ''' result with reportmondai.
    ''' </summary>
    Sub kurikaito()
        ' Grades once per problem: han is set by Button1_Click and cleared below.
        If Not han Then
            Exit Sub
        End If
        Button2.Hide()
        Button1.Show()
        Dim p As New Bitmap(PictureBox1.Image)
        Dim g As Graphics = Graphics.FromImage(p)

        If uekai = 3 Then

            ' Empty input reverses the button swap and leaves han True, so the student can still
            ' answer.
            If TextBox5.Text = "" Then
                Button1.Hide()
                Button2.Show()
                g.Dispose()
                p.Dispose()
                Exit Sub
            End If
            han = False


            ' Plain string equality: an equivalent form such as "1√15" does not match "√15", and
            ' neither does a leading zero.
            If kota1st = TextBox5.Text Then

                ' Tints the answer area from x 450 rightward, behind where the typed answer is
                ' drawn below.
                g.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()

                Button1.Focus()

                ' Label8 counts correct answers.
                Label8.Text = CInt(Label8.Text) + 1
            Else

                g.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                ' Label13 counts wrong answers. With CheckBox1 ticked, a wrong answer also opens
                ' the solution window.
                Label13.Text = CInt(Label13.Text) + 1
                If CheckBox1.Checked Then
                    Form13.Show()
                    Form13.Focus()
                End If
            End If
        End If

        ' Accuracy as an unrounded percentage: 7 correct out of 9 shown gives 77.77…. Label6 was
        ' incremented by Button1_Click before han could be True.
        Label10.Text = CInt(Label8.Text) * 100 / CInt(Label6.Text)  '正解率
        Dim angle, ct As Integer

        ' zikei is the position of √ in the answer. Characters are counted as 29 pixels each from
        ' x 450, and ct is where the radicand and its overbar start.
        Dim zikei As Integer = TextBox5.Text.IndexOf("√")

        ct = zikei * 29 + 490 - 5

        If uekai = 3 Then
            If zikei = -1 Then  'ルート記号（ｒ）なしで表示
                g.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else
                ' Trace for "3√5": zikei = 1 and ct = 514. "3√" is drawn at 450 and "5" at 514,
                ' and angle = 1·29+15 = 44 gives an overbar from 514 to 558 at y 45.
                Dim lfstr = TextBox5.Text.Substring(0, zikei + 1)
                Dim rgstr = TextBox5.Text.Substring(zikei + 1)

                angle = rgstr.Length * 29 + 15
                g.DrawString(lfstr, fnt, Brushes.Black, 450, 40)
                g.DrawLine(rutopen, ct, 45, ct + angle, 45)
                g.DrawString(rgstr, fnt, Brushes.Black, ct, 40)
            End If


        End If

        g.Dispose()
        PictureBox1.Image = p
        PictureBox1.BringToFront()
        ' Tells the next Button1_Click that reportmondai already advanced monsu.
        kaitohan = True
        reportmondai()
    End Sub

    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' han is set per problem in Button1_Click and cleared by grading. An Enter after grading
            ' moves focus to Button1 instead of grading again.
            If Not han Then
                Button1.Focus()
                Exit Sub
            End If
            kurikaito()
        End If

        ' R appends √ at the end instead of the letter. The letter itself is then rejected by
        ' TextBox5_KeyPress, which only lets digits, backspace, '-' and '.' through.
        If e.KeyCode = Keys.R Then

            TextBox5.Text = TextBox5.Text + "√"
            TextBox5.Select(TextBox5.Text.Length, 0)

            ' Label15 is a 4-pixel bar that serves as the on-screen overbar after √. It starts 29
            ' pixels per character past x 510 and is shorter the longer the text is. With "3√" it
            ' sits at x 568 and is 92 wide.
            Label15.Width = 150 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 510 + TextBox5.Text.Length * 29
            Label15.BringToFront()

        End If
    End Sub

    ''' <summary>
    ''' Deleting the √, for example with backspace, collapses the bar again.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' On-screen √ key, the same as pressing R; focus moves to TextBox5 first so typing continues
    ''' there.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        TextBox5.Focus()
        TextBox5.Text = TextBox5.Text + "√"
        TextBox5.Select(TextBox5.Text.Length, 0)

        Label15.Width = 150 - TextBox5.Text.Length * 29
        Label15.Height = 4
        Label15.Top = 137
        Label15.Left = 510 + TextBox5.Text.Length * 29
        Label15.BringToFront()

    End Sub

    ''' <summary>
    ''' Typed characters allowed are digits, backspace, '-' and '.'. So √ can only come from R or
    ''' Button7.
    ''' </summary>
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress

        If Not ((e.KeyChar >= "0"c) AndAlso (e.KeyChar <= "9"c)) Then
            If Not e.KeyChar = Chr(8) And Not e.KeyChar = "-"c And Not e.KeyChar = "."c Then
                e.Handled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Closing the drill also closes the record, solution and other companion forms.
    ''' </summary>
    Private Sub Form11_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form12.Close()
        Form13.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" & vbLf & vbLf & "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf & "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf & "　分数の符号の切替えは，「+-」でもできます。",
                        "入力説明", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Enter on Button1 goes to kurikaito, which returns at once while han is False.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            kurikaito()
        End If
    End Sub

    ''' <summary>
    ''' Counts by deleting every occurrence and comparing lengths, which is exact for a
    ''' one-character ssc. Example: "√2×√3×√5" with "×" gives 8 − 6 = 2.
    ''' </summary>
    Function countchar(ByVal ss As String, ByVal ssc As String) As Integer
        'ss内にある ssc の数を数える
        Dim sTmp As String = ss.Replace(ssc, "")
        countchar = ss.Length - sTmp.Length
    End Function

    ''' <summary>
    ''' Estimates drawn width in pixels: 31 per ×, ÷ or ＋, 18 per -, ( or ), 15 per half-width
    ''' space, 40 per full-width space and 30 per other character, plus 7. "(-3)" gives 30 + 3·18 +
    ''' 7 = 91.
    ''' </summary>
    Function dotsu(ByVal sss As String) As Integer
        Dim kakeru, waru, plus, minus, kakko1, kakko2 As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        Dim enzan As Integer = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2
        Dim hankaku As Integer = countchar(sss, " ")
        Dim zenkaku As Integer = countchar(sss, "　")
        Dim mozisu As Integer = (sss.Length - enzan - kigou - hankaku - zenkaku)
        dotsu = mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function

    ''' <summary>
    ''' Draws √ over sn with a superscript 2, wrapping sn as (-sn) when fugo is −1, and returns the
    ''' width for the next symbol. For "7" with sign 0 it returns 38+27+11+14 = 90; for "(-7)" it
    ''' returns 38+108+11−4 = 153.
    ''' </summary>
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        If sn = "" Then
            rutonaka2 = 0
            Exit Function
        End If

        Dim bun As Integer
        Dim sn2 As String
        Dim minuichi As Object

        ' minuichi shifts the exponent, the overbar end and the returned width: −4 after the
        ' closing parenthesis, +14 after a bare number.
        If fugo = -1 Then
            sn2 = "(-" & sn & ")"
            minuichi = -4
        Else
            sn2 = sn
            minuichi = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)

        g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 38 - 8 + minuichi, 6)
        g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + minuichi, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        bun = 38 + 27 * sn2.Length + 11 + minuichi
        rutonaka2 = bun
    End Function


    ''' <summary>
    ''' Draws √usn over √ssn as a fraction in mgbb, centering the shorter one under or over the
    ''' longer. It returns 38 + 27 × the longer length + 20, or 0 if either part is empty.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        If usn = "" Or ssn = "" Then
            rutobun2 = 0
            Exit Function
        End If
        Dim furi, rbun As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        ' Half the length gap in pixels, rounded to a whole pixel on assignment. Lengths 3 and 1
        ' give 27; lengths 2 and 1 give 13.5, stored as 14.
        furi = Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        If usn.Length > ssn.Length Then  '上の方が数値が長い時
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)   '上
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)   '上
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)   '上
            gb.DrawString("√", fnbig, Brushes.Black, furi, 55)   '下
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 56)  '下
            gb.DrawLine(rutopen, 38 + furi, 60, 27 * ssn.Length + 20 + 38 + furi, 60)  '下

        Else
            gb.DrawString("√", fnbig, Brushes.Black, furi, 0)   '上
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 1)   '上
            gb.DrawLine(rutopen, 38 + furi, 5, 27 * usn.Length + 20 + 38 + furi, 5)   '上
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)   '下
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)  '下
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)  '下
        End If

        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        rbun = 38 + 27 * nagatan.Length + 20
        rutobun2 = rbun
    End Function

    ''' <summary>
    ''' Draws √(ssn² × nsn), with the superscript 2 only when sisu &gt; 1, and returns the full
    ''' width. For ssn "3", nsn "5" and sisu 2 that is 38+54+34+22+27 = 175.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer  '√外数入り
        If ssn = "" Then
            rutosoto = 0
            Exit Function
        End If
        Dim sotomozi As Integer
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim sisuup As Integer
        If sisu > 1 Then
            sisuup = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            sisuup = 0
        End If

        Dim nsnzi As String
        ' With no outer factor, nothing follows ssn, and sisuup = −10 pulls the overbar end and
        ' the returned width back.
        If nsn = "" Then
            nsnzi = ""
            sisuup = -10
        Else
            nsnzi = "×" & nsn
        End If
        g.DrawString(nsnzi, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisuup, 0)

        g.DrawLine(rutopen, 38, 5, 27 * nsnzi.Length + 82 + sisuup + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        sotomozi = 38 + 27 * nsnzi.Length + 34 + sisuup + 27 * ssn.Length
        rutosoto = sotomozi
    End Function

    ''' <summary>
    ''' Draws √(nsn×ssn), with a superscript 2 after the product when sisu &gt; 1. For "2", "3" and
    ''' sisu 1 the product text has 3 characters, giving 38+81+38 = 157.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer  '√手前の数無し√外数入り
        If nsn = "" Or ssn = "" Then
            rutosoto2 = 0
            Exit Function
        End If
        Dim sotomozi As Integer
        Dim nn As String = nsn & "×" & ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(nn, fnbig, Brushes.Black, 38, 0)

        Dim sisuup As Integer
        If sisu > 1 Then
            sisuup = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * nn.Length + 20 + 38 + 7 + sisuup, 6)
        Else
            sisuup = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * nn.Length + 20 + 38 + 28 + sisuup, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        sotomozi = 38 + 27 * nn.Length + 10 + 18 + 10 + sisuup
        rutosoto2 = sotomozi
    End Function

    ''' <summary>
    ''' Plain √sn with an overbar; returns 38 + 27 per character + 10. For example, "13" gives 102.
    ''' An empty sn draws nothing and returns 0.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            ruto = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim bun As Integer = 38 + 27 * sn.Length + 10
        ruto = bun
    End Function

    ''' <summary>
    ''' Draws (√sn) or (−√sn) with an optional exponent. left = 30 shifts everything right to make
    ''' room for the minus. For "7" with sign 0 and sisu 2, ")" goes at 97, "2" at 120, and the
    ''' function returns 130.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then
            rutokakko = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        Dim bun, left As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            left = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            left = 0  'fugoaは行わない
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 53 + left, 0)

        g.DrawLine(rutopen, 58 + left, 5, 27 * sn.Length + 73 + left, 5)  'rutopen

        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + left, 0)
        ' The exponent adds 20 pixels to the returned width (65 instead of 45 past the number).
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + left, 0)
            bun = 38 + 27 * sn.Length + 65 + left
        Else
            bun = 38 + 27 * sn.Length + 45 + left
        End If
        ggb.DrawImage(mgaa, itix, itiy)


        rutokakko = bun
    End Function

    ''' <summary>
    ''' Draws one root over a fraction, usn over ssn, with a fraction bar at y 54. Returns 38 + 27 ×
    ''' the longer length + 15.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim bun As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        ' A single empty part is still drawn. Passing Nothing for either part would already fail
        ' at .Length above.
        If ssn = "" And usn = "" Then
            rutobun = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Stretching the freshly cleared mgaa to 350x160 both wipes mgbb and turns the √ into a
        ' double-height sign spanning numerator and denominator.
        gb.DrawImage(mgaa, 0, 0, 350, 160)   '上の√

        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * nagatan.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * nagatan.Length + 20 + 35, 54)
        ' Centers the shorter of numerator and denominator, rounded as in rutobun2.
        Dim furi As Integer = Abs(usn.Length - ssn.Length) * 27 / 2

        If usn.Length > ssn.Length Then  '上の√のほうが数値が長い時
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)   '上
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 50)  '下

        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 3)   '上
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)  '下
        End If
        ggb.DrawImage(mgbb, itix, itiy)

        bun = 38 + 27 * nagatan.Length + 15
        rutobun = bun
    End Function

    ''' <summary>
    ''' Parenthesised fraction root, (√(usn/ssn)) or (−√(usn/ssn)), with an optional exponent. The
    ''' parentheses and √ are drawn on mgaa and stretched to double height, then the numbers and
    ''' bars are drawn at full size over them.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer

        Dim bun, left As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        If ssn = "" And usn = "" Then
            rutobunkakko = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            left = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            left = -2  'fugoaは行わない
        End If

        ' Places ")" after the longer number before stretching, so it ends up tall enough for both
        ' lines.
        bun = 38 + 27 * nagatan.Length + 17 + 20 + left
        g.DrawString(")", fnbig, Brushes.Black, bun, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)   '上の√

        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 56 + left, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + left, 5, 27 * nagatan.Length + 78 + left, 5)
        gb.DrawLine(rutopen, 60 + left, 54, 27 * nagatan.Length + 75 + left, 54)
        Dim furi As Integer = Abs(usn.Length - ssn.Length) * 27 / 2

        If usn.Length > ssn.Length Then  '上の√のほうが数値が長い時
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + left, 3)   '上
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + furi + left, 50)  '下
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + furi + left, 3)   '上
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + left, 50)  '下
        End If
        ' The exponent goes at the top right, and the returned width grows from 53 to 60 past the
        ' longer number, plus left for a minus sign.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * nagatan.Length + 55 + left, 0)
            bun = 38 + 27 * nagatan.Length + 60 + left
        Else
            bun = 38 + 27 * nagatan.Length + 53 + left
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        rutobunkakko = bun
    End Function

End Class
