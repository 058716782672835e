''' <summary>
''' Runs a drill of square-root division problems. Each round, Button1_Click picks two primes p and
''' q from a weighted table, draws √(p·q) ÷ √q = into the bitmap rutovas and expects the text "√p"
''' in TextBox5. kurikaito checks that text once per problem, guarded by han. It paints the verdict
''' and the typed answer onto a copy of the problem image, updates the correct, wrong and percentage
''' labels, and calls reportmondai. monde and reportmondai copy the current problem image into one
''' cell of the record grid canvasall shown in Form62; reportmondai then advances monsu, and the
''' drill ends once it passes 30. The ruto* functions share the scratch bitmaps mgaa and mgbb: each
''' clears one, draws a root expression, stamps the whole scratch onto rutovas and returns the width
''' it used, so callers can chain items left to right.
''' </summary>
Public Class Form61

    '利用する変数の定義
    '整数の問題では，数字は次の変数でルートの前に付ける。
    '分数の問題では，分子分母の数字に利用する。
    Public fa1 As Integer '問題のルート前数１つめ
    Public ba1 As Integer '問題のルート前数２つめ
    Public fa2 As Integer '答えのルート前数
    ''' <summary>
    ''' 1-based index of the current problem, set to 1 in Form61_Load. It picks the record cell in
    ''' monde and reportmondai. reportmondai raises it after each check, and Button1_Click raises it
    ''' when the solution window was opened without a check.
    ''' </summary>
    Public monsu As Integer '問題数

    '問題数が10を超えたときに10で割った余りを格納する変数
    Public monsux As Integer
    ''' <summary>
    ''' monsux holds the 1-based column of the record grid and monsuy the row, 1 to 10. Both are
    ''' recomputed from monsu in monde and reportmondai.
    ''' </summary>
    Public monsuy As Integer

    'uekaiは今出している式の番号
    Public uekai As Integer
    '変数kotafugoは式の答えに入れる符号のデータを入れる変数
    'ユーザーの答えと照らし合わせる変数
    Public kotafugo As String

    'fugofとfugobは問題の符号を格納する。
    Public fugof As String
    Public fugob As String

    '同じ式を別の単位に変換してそれを格納する変数
    'fは分母又は分子の変化
    Public f1 As String   '文字変換格納
    Public b1 As String
    Public f2 As String
    ''' <summary>
    ''' Built as "√" &amp; kota1 and compared with TextBox5.Text as an exact string. For kota1 = 3
    ''' only "√3" matches: "√03", a leading space or "3" alone count as wrong.
    ''' </summary>
    Public kota1st As String '答えの面倒な計算の式の答えを記録
    Public fugofa As Integer
    Public fugoba As Integer '問題の符号を数値で示す -1:ー，1:プラス，0:空白
    ''' <summary>
    ''' The prime left under the root in the answer, taken from mondaiy in Button1_Click.
    ''' </summary>
    Public kota1 As Integer
    Public kota2 As Integer
    Public kotafu As Integer
    Public kotafugoa As Integer

    '解答をひらいた後，問題を生成するときに計算させる変数
    Public fukai As Integer

    '解説の為の変数……やくはkota3
    Public yaku As Integer   '解説で出てくる約数の５個め

    ''' <summary>
    ''' Not read or written by the methods in this class.
    ''' </summary>
    Public zenkai As Integer '解説で前にだしていた式のこと

    '画像出力に利用する変数
    Public canvasall As New System.Drawing.Bitmap(Form62.PictureBox1.Width, Form62.PictureBox1.Height)

    Public kirokuhyouji As Boolean '解説の途中での記録の表示
    ''' <summary>
    ''' Set to True in Button1_Click and cleared by kurikaito only after a non-empty answer is
    ''' checked, so an empty answer leaves the check available.
    ''' </summary>
    Public han As Boolean  '同じ問題で，答えを複数回押すのを防ぐ変数

    Public sspeed As Integer
    ''' <summary>
    ''' True once kurikaito has checked the current problem. Button1_Click reads it with kaisetu to
    ''' decide whether monsu still needs advancing.
    ''' </summary>
    Public kaitohan As Boolean
    ''' <summary>
    ''' True after Button6 opened the solution window Form63 for a problem that has an image.
    ''' </summary>
    Public kaisetu As Boolean
    Public monpattern As Integer  '解き方の表の問題

    Public sisu1 As Integer
    Public sisu2 As Integer
    Public maeato As Integer
    Public kotafugokai As Boolean

    '--------以下変更分--------------
    '左から１／３のBitmap作成
    '自由に左から２／３の描画

    'Bitmapの作成
    Public canvas As New System.Drawing.Bitmap(631, 130)

    'Graphicsオブジェクトを作成
    Public gg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(canvas)

    ''' <summary>
    ''' The problem image, wiped and redrawn by every Button1_Click. It is assigned to PictureBox1
    ''' as it is, so kurikaito marks a copy rather than this bitmap.
    ''' </summary>
    Private rutovas As New System.Drawing.Bitmap(631, 130)
    Private ggb As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Shared scratch for one line of root text. Every user clears it to white and stamps all
    ''' 350x80 pixels onto rutovas, so each stamp also whitens whatever lay to its right. Text that
    ''' must survive, such as "÷", has to be drawn after the stamp to its left.
    ''' </summary>
    Private mgaa As New Bitmap(350, 80) 'ルート１個作る用，利用速度の為これを利用する
    Private g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Shared scratch for two-line roots and fractions. rutobun and rutobunkakko fill it by
    ''' stretching mgaa to double height, so they overwrite mgaa first.
    ''' </summary>
    Private mgbb As New Bitmap(350, 160) 'ルートの分数作る用，結構面倒
    Private gb As Graphics = Graphics.FromImage(mgbb)

    '大きさを設定
    Private fnbig As New Font("ＭＳ Ｐゴシック", 40)
    ''' <summary>
    ''' Size of the small superscript exponents drawn beside roots.
    ''' </summary>
    Private fnsisu As New Font("ＭＳ Ｐゴシック", 20)

    ''' <summary>
    ''' A 4-pixel pen used for every overline over a root and every fraction bar.
    ''' </summary>
    Private rutopen As New Pen(Color.Black, 4)
    '既存の小数点（・）に使うサイズで描くと，ピッタリいく計算です

    Private fnt As New Font("ＭＳ Ｐゴシック", 40)
    Private fnt2 As New Font("ＭＳ Ｐゴシック", 20)

    ''' <summary>
    ''' Indices 2 to 26 hold the first 25 primes, filled in Button1_Click. sosuform only returns
    ''' values in that range, so indices 0 and 1 stay unused.
    ''' </summary>
    Dim sosu(26) As Integer
    ''' <summary>
    ''' One Random shared by every sosuform call.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' Receives the index chosen by the latest sosuform draw.
    ''' </summary>
    Dim fatai As Integer
    ''' <summary>
    ''' Starts with the record window enabled and the first problem numbered 1. The √ overline bar
    ''' Label15 is zero width and sent to the back until a √ is typed.
    ''' </summary>
    Private Sub Form61_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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
    End Sub

    ''' <summary>
    ''' Toggles the record window Form62. Turning it on shows Form62 again with canvasall, so
    ''' problems logged while it was hidden reappear.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If kirokuhyouji = False Then
            kirokuhyouji = True
            Button3.Text = "記録非表示"
        Else
            kirokuhyouji = False
            Button3.Text = "記録表示"
            Form62.Hide()
        End If
        If kirokuhyouji = True Then
            Form62.Show()
            Form62.PictureBox1.Image = canvasall
        End If

    End Sub


    ''' <summary>
    ''' Returns an index into sosu, weighted toward small primes. Any hani above 104 gives 2,
    ''' otherwise x is drawn from 0 to hani-1. With hani = 104, x = 5 gives index 2 (prime 2) and x
    ''' = 84 gives index 20 (prime 67). With hani = 43 only indices 2 to 6 can occur (primes 2 to
    ''' 11), and x = 41 or 42 gives index 6. Every x from 0 to 104 falls in some Case, so fatai is
    ''' always set.
    ''' </summary>
    Function sosuform(hani As Integer) As Integer
        If hani > 104 Then
            Return 2
        Else
            Dim x As Integer
            x = rnd.Next(0, hani)
            Select Case x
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
        End If
    End Function

    ''' <summary>
    ''' Produces the next problem: picks the two primes, draws the expression, resets answer state
    ''' and logs the bare problem into the record grid. The first branch of the limit test shows
    ''' Form65 instead once monsu exceeds 30.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A problem whose solution window was opened without checking an answer never reached
        ' reportmondai, so it is advanced here, before the limit below, to keep its log entry. If
        ' neither happened, the next problem overwrites the same cell.
        If kaitohan = False And kaisetu = True Then
            monsu += 1
        End If

        kaitohan = False
        kaisetu = False
        If monsu > 30 Then
            Form65.Show()
            Form65.BringToFront()
        Else
            ' Allows one check, by Enter in TextBox5 or by Button2; the check clears it again.
            han = True

            Button2.Show()


            'lebal6は問題数
            Label6.Text = (Integer.Parse(Label6.Text) + 1).ToString()

            '勢いよく問題を回したとき，答えの文字が残ってしまうから全文字を消す。
            TextBox5.Text = ""
            Button1.Text = "次の問題"
            ' Button1 stays hidden until kurikaito or Button6 shows it again, so a problem cannot
            ' be skipped by clicking straight through.
            Button1.Hide()

            ' Closes any solution window left open from the previous problem.
            Form63.Close()

            '問題の深さは1，次の答えの深さはnのため，
            fukai = 1
            ' uekai stays at 1 while the expression is drawn and becomes 3 below. kurikaito only
            ' judges answers when it is 3.
            uekai = 1

            '問題の符号を空白に
            kotafugo = ""
            kotafugoa = 1


            '素数リスト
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


            Dim rr As New Random


            PictureBox1.BringToFront()

            ' Whitens rutovas from x = 0 to 594 before the new expression is stamped on.
            ggb.FillRectangle(Brushes.White, 0, 0, 594, 130)

            Dim mondaix As Integer
            Dim mondaiy As Integer

            '無駄な素数を使わないようにする
            mondaiy = sosuform(104) '上が素数専用．2単語で明瞭
            ' Compares the index, not the prime: index 8 and up means a prime of 17 or more. In
            ' that case the divisor comes only from indices 2 to 6 (primes 2 to 11), keeping the
            ' dividend p·q smaller.
            If mondaiy > 7 Then '整数出さない率
                mondaix = sosuform(43) 'lazy.計算量を増やすために分母を減らした，出る確率も減る
            Else '7以下なら1/4の確率で整数確定
                mondaix = sosuform(104) 'lazy100通り
            End If

            ' Converts both drawn indices to primes. For example, indices 3 and 4 become 3 and 5.
            mondaiy = sosu(mondaiy)
            mondaix = sosu(mondaix)

            '事前に用意していた3つの変数に整数を代入
            Dim tt As Integer
            ' The dividend is the product. With mondaiy = 3 and mondaix = 5 the problem is √15 ÷
            ' √5 and the answer is √3; equal primes, such as 3 and 3, give √9 ÷ √3.
            tt = mondaiy * mondaix

            'こちらは2へんすうに代入
            fa1 = tt
            ba1 = mondaix
            kota1 = mondaiy
            ''以下やることに従っての要素

            f1 = fa1.ToString '問題の文字変換格納
            b1 = ba1.ToString '問題の文字変換格納
            kota1st = "√" & kota1.ToString() '文字変換格納

            '   計算式を表示　100*50
            ''''''''''''''''''''''''''''''''
            Dim tx As Integer
            Dim ty As Integer
            Dim ix As Integer
            ' Chains the items left to right using the widths ruto returns. For f1 = "15": ruto
            ' returns 38+2·27+10 = 102, "÷" goes at 202, the second root at 262, and for b1 = "5"
            ' the "=" lands at 102+75+160 = 337. "÷" is drawn after the first stamp so that
            ' stamp's white area cannot cover it.
            ix = 100
            tx = ruto(ix, 40, f1)
            ggb.DrawString("÷", fnbig, Brushes.Black, tx + ix, 40)
            ty = ruto(tx + 60 + ix, 40, b1)
            ggb.DrawString("=", fnbig, Brushes.Black, tx + ty + 60 + ix, 40)

            ''   計算式を表示
            ''''''''''''''''''''''''''''''''


            PictureBox1.Image = rutovas

            kota2 = 1
            kotafu = 1
            ' These hidden text boxes keep a copy of the two primes; assigning an Integer to Text
            ' converts it to its string.
            TextBox1.Text = mondaiy
            TextBox2.Text = mondaix

            ' Opens the answer check for kurikaito.
            uekai = 3
            fukai = 1


            PictureBox2.BringToFront()

            TextBox5.BringToFront()
            TextBox5.Focus()
            TextBox5.Focus()

            ' Shows the "enter the answer" prompt; monde then logs the unmarked problem into its
            ' record cell.
            kaitomae()

            monde()

            '最後に一番前に出す
            Me.BringToFront()

            'この下を追加
            If kaitohan = False And kaisetu = True Then
                monsu += 1
            End If

            kaitohan = False
            kaisetu = False

        End If
    End Sub


    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs)
        'Backspaceは許可
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            'それ以外は無効にする
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(sender As Object, e As KeyPressEventArgs)
        'Backspaceは許可
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            'それ以外は無効にする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Paints the prompt panel into PictureBox3 on a new bitmap each time; the font and Graphics
    ''' are disposed, and the bitmap is kept by the picture box.
    ''' </summary>
    Sub kaitomae()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        'DrawStringで使用するフォントを作成する
        Dim fn As New Font("Arial", 20)


        g.FillRectangle(Brushes.PaleTurquoise, 0, 0, 170, 124)
        g.DrawString("答えを入れ", fn, Brushes.SlateGray, 13, 25)

        g.DrawString("解答クリック", fn, Brushes.DimGray, 10, 65)
        'リソースを解放する
        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = canvas
    End Sub

    ''' <summary>
    ''' Paints the "correct" panel into PictureBox3.
    ''' </summary>
    Sub kaitogosei()
        Dim canvas2 As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g2 As Graphics = Graphics.FromImage(canvas2)

        'DrawStringで使用するフォントを作成する
        Dim fn As New Font("Arial", 40, FontStyle.Bold) '大きさ４０，太字


        g2.FillEllipse(Brushes.LightCyan, 0, 0, 170, 124)
        g2.DrawString("正解", fn, Brushes.Violet, 16, 36)

        'リソースを解放する
        g2.Dispose()
        fn.Dispose()


        PictureBox3.Image = canvas2
    End Sub

    ''' <summary>
    ''' Paints the "wrong" panel into PictureBox3; the ellipse plus the inner rectangle give a
    ''' rounded yellow box.
    ''' </summary>
    Sub kaitogomati()
        Dim canvas2 As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g2 As Graphics = Graphics.FromImage(canvas2)

        'DrawStringで使用するフォントを作成する
        Dim fn As New Font("Arial", 30) '大きさ３０

        g2.FillEllipse(Brushes.Yellow, 0, 0, 170, 124)
        g2.FillRectangle(Brushes.Yellow, 10, 10, 150, 104)
        g2.DrawString("間違い", fn, Brushes.Gray, 16, 39)

        'リソースを解放する
        g2.Dispose()
        fn.Dispose()

        PictureBox3.Image = canvas2
    End Sub

    ''' <summary>
    ''' Paints the "click for next problem" panel after the solution window was opened.
    ''' </summary>
    Sub tokikata()
        Dim canvas As New Bitmap(PictureBox3.Width, PictureBox3.Height)

        Dim g As Graphics = Graphics.FromImage(canvas)

        'DrawStringで使用するフォントを作成する
        Dim fn As New Font("Arial", 20)


        g.FillRectangle(Brushes.Moccasin, 0, 0, 170, 124)
        g.DrawString("次の問題を", fn, Brushes.SlateGray, 13, 25)

        g.DrawString("　クリック", fn, Brushes.DimGray, 20, 65)
        'リソースを解放する
        g.Dispose()
        fn.Dispose()

        PictureBox3.Image = canvas
    End Sub

    ''' <summary>
    ''' Copies the current PictureBox1 image into record cell (monsux, monsuy), scaled to 200x50.
    ''' Cells are 250 px apart across and 50 px apart down. monsu = 10 gives row 10, column 1, at
    ''' (0, 450). monsu = 11 gives Ceiling(1.1) = 2 and row 1, at (250, 0).
    ''' </summary>
    Sub monde()

        If kirokuhyouji = True Then
            Form62.Show()
        End If

        '   問題を横に 0-250-500   から  0-x
        'は堂々と外に出す奴なんだ。
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        '       左から右に   0-250に配置
        Dim mon As New Bitmap(PictureBox1.Image)
        '   mongだと答えに上書きされてしまう
        Dim mong As Graphics = Graphics.FromImage(canvasall)
        'Graphicsの補間方法として高品質双三次補間を指定する
        mong.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Redraws Form62's current image onto canvasall first. When that image is canvasall
        ' itself, it is copied into mox before drawing, so the grid is not read and written as the
        ' same bitmap.
        If Not Form62.PictureBox1.Image Is Nothing Then
            Dim mox As New Bitmap(Form62.PictureBox1.Image)
            mong.DrawImage(mox, 0, 0, Form62.PictureBox1.Width, Form62.PictureBox1.Height)
            mox.Dispose()
        End If

        mong.DrawImage(mon, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        mong.Dispose()
        mon.Dispose()

        Form62.PictureBox1.Image = canvasall
    End Sub



    'reportmondaiは（解けん）をクリックした時にPictureBox1の表示を右下に下げる，monsuの更に下段に表示させる
    Sub reportmondai()
        If kirokuhyouji = True Then
            Form62.Show()
        End If

        '   問題を横に 0-250-500   から  0-x
        'は堂々と外に出す奴なんだ。
        monsuy = monsu Mod 10
        If monsuy = 0 Then
            monsuy = 10
        End If
        monsux = Math.Ceiling(monsu / 10)

        '       左から右に   0-250に配置
        Dim mon As New Bitmap(PictureBox1.Image)
        '   mongだと答えに上書きされてしまう
        Dim mong As Graphics = Graphics.FromImage(canvasall)
        'Graphicsの補間方法として高品質双三次補間を指定する
        mong.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        If Not Form62.PictureBox1.Image Is Nothing Then
            Dim mox As New Bitmap(Form62.PictureBox1.Image)
            mong.DrawImage(mox, 0, 0, Form62.PictureBox1.Width, Form62.PictureBox1.Height)
            mox.Dispose()
        End If

        mong.DrawImage(mon, (monsux - 1) * 250, (monsuy - 1) * 50, 200, 50)
        mong.Dispose()
        mon.Dispose()

        Form62.PictureBox1.Image = canvasall

        ' Advancing here, after the cell is drawn, lets the next problem's monde use a fresh cell.
        monsu += 1

    End Sub

    ''' <summary>
    ''' Button2 triggers the same check as Enter in TextBox5.
    ''' </summary>
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        kurikaito()

    End Sub

    ''' <summary>
    ''' Gives up on the problem: swaps the check button for the next-problem button and shows the
    ''' prompt. When a problem exists, it opens Form63 and sets kaisetu so that Button1_Click still
    ''' advances monsu.
    ''' </summary>
    Private Sub Button6_Click_1(sender As Object, e As EventArgs) Handles Button6.Click
        Button1.Show()
        Button2.Hide()
        tokikata()
        If PictureBox1.Image Is Nothing Then
            Exit Sub
        Else
            Form63.Show()
            kaisetu = True
            Form63.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Judges TextBox5 against kota1st and marks a copy of the problem image. The right part from x
    ''' = 450 is painted cyan or yellow and the typed answer is redrawn there with a real overline.
    ''' It then updates the counters and logs the result through reportmondai.
    ''' </summary>
    Sub kurikaito()
        '問題がまだ無いとき、答え合わせ済みのときは何もしない
        If PictureBox1.Image Is Nothing Or Not han Then
            Exit Sub
        End If
        Button2.Hide()
        Button1.Show()
        Dim mon4 As New Bitmap(PictureBox1.Image)
        Dim mong4 As Graphics = Graphics.FromImage(mon4)
        If uekai = 3 Then

            '式を見て判断
            If TextBox5.Text = "" Then
                ' An empty answer restores the buttons and leaves han set, so the same problem can
                ' still be checked.
                Button1.Hide()
                Button2.Show()
                mong4.Dispose()
                mon4.Dispose()
                Exit Sub

            ElseIf kota1st = TextBox5.Text Then
                mong4.FillRectangle(Brushes.LightCyan, 450, 0, 365, 130)
                kaitogosei()
                Button1.Focus()
                Label8.Text = (Integer.Parse(Label8.Text) + 1).ToString()
            Else
                mong4.FillRectangle(Brushes.Yellow, 450, 0, 365, 130)
                kaitogomati()
                Label13.Text = (Integer.Parse(Label13.Text) + 1).ToString()
                '間違いならば答えの一覧を表示，選択．
                If CheckBox1.Checked = True Then
                    Form63.Show()
                    Form63.Focus()
                End If

            End If
        End If

        han = False
        ' Percentage correct over problems shown, using floating division: 2 right out of 3 shown
        ' displays 66.66… rather than a rounded value.
        Label10.Text = (Integer.Parse(Label8.Text) * 100 / Integer.Parse(Label6.Text)).ToString()


        '開方記号を表示
        Dim ss2 As Integer  '記号の添え字
        Dim sw As Integer

        ss2 = TextBox5.Text.IndexOf("√")
        ' Places the overline after the √, assuming 29 px per character. For "√3": ss2 = 0, sw =
        ' 485, tx2 = "3", and the line runs from 485 to 529 at y = 45. For "2√3" it starts at 514.
        sw = ss2 * 29 + 490 - 5
        If uekai = 3 Then
            If ss2 = -1 Then
                mong4.DrawString(TextBox5.Text, fnt, Brushes.Black, 450, 40)
            Else

                Dim tx1 As String '左の数字
                Dim tx2 As String '√の右
                Dim xx As Integer '線の長さ
                ' tx1 keeps everything up to and including √, and tx2 is the radicand drawn under
                ' the line. Only the first √ is split; any later √ stays inside tx2.
                tx1 = TextBox5.Text.Substring(0, ss2 + 1)
                tx2 = TextBox5.Text.Substring(ss2 + 1)
                xx = tx2.Length * 29 + 15

                mong4.DrawString(tx1, fnt, Brushes.Black, 450, 40)
                mong4.DrawLine(rutopen, sw, 45, sw + xx, 45)
                mong4.DrawString(tx2, fnt, Brushes.Black, sw, 40)

            End If
        End If
        mong4.Dispose()
        PictureBox1.Image = mon4
        PictureBox1.BringToFront()

        ' Marks the problem as checked so that Button1_Click does not advance monsu a second time.
        kaitohan = True

        reportmondai()

    End Sub

    ''' <summary>
    ''' Enter checks the answer while han is set and otherwise moves focus to Button1. R appends √
    ''' at the end; the letter itself is dropped because TextBox5_KeyPress refuses non-digits.
    ''' </summary>
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Not han Then 'han = false なら
                Button1.Focus()
                Exit Sub
            Else
                kurikaito()
            End If
        End If

        If e.KeyCode = Keys.R Then
            TextBox5.Text = TextBox5.Text & "√"
            TextBox5.Select(TextBox5.Text.Length, 0)      'セレクトスルーでカーソルを最後にもっていく
            ' Label15 acts as the overline shown while typing. It starts just after the current
            ' text and shrinks as the text grows: with "√" alone, Left = 529 and Width = 136.
            Label15.Width = 165 - TextBox5.Text.Length * 29
            Label15.Height = 4
            Label15.Top = 137
            Label15.Left = 500 + TextBox5.Text.Length * 29
            Label15.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' Hides the overline bar once no √ is left, for example after Backspace or when a new problem
    ''' clears the box.
    ''' </summary>
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If TextBox5.Text.IndexOf("√") = -1 Then
            Label15.Width = 0
            Label15.SendToBack()
        End If
    End Sub
    ''' <summary>
    ''' Button7 has the same effect as the R key, returning focus to TextBox5 first.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TextBox5.Focus()
        TextBox5.Text = TextBox5.Text & "√"
        TextBox5.Select(TextBox5.Text.Length, 0)      'セレクトスルーでカーソルを最後にもっていく
        Label15.Width = 165 - TextBox5.Text.Length * 29 '長さの元は161である
        Label15.Height = 4
        Label15.Top = 137
        Label15.Left = 500 + TextBox5.Text.Length * 29
        Label15.BringToFront()
    End Sub


    '半角数字と記号のみ入力可能
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        'Backspaceと記号(-.)は許可

        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> "."c Then
            'それ以外は無効にする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Closing the drill also closes its companion windows.
    ''' </summary>
    Private Sub Form61_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        Form62.Close()
        Form63.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
        Form17.Close()
        Form64.Close() '忘れない．

    End Sub

    Private Sub PictureBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        MessageBox.Show("カーソルがTextBox内にあるとき" & vbLf & vbLf &
                        "　分数と整数の切替えは，「/」でも切替えができます。" & vbLf & vbLf &
                        "　分数の分子と分母の入力の切替えは，「＊」でも切替えができます。" & vbLf & vbLf &
                        "　分数の符号の切替えは，「+-」でもできます。", "入力説明",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Enter on Button1 runs the check. After a check han is False, so kurikaito returns without
    ''' doing anything.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown

        If e.KeyCode = Keys.Enter Then
            kurikaito()
        End If
    End Sub

    '整数は数えないことにする。
    '置換を行う
    Public Function countchar(ByVal ss As String, ByVal ssc As String) As Integer
        '対象ssのssc文字数をカウント 
        Dim sw As String
        Dim iCount As Integer
        sw = ss.Replace(ssc, "")
        iCount = ss.Length - sw.Length
        Return iCount
    End Function

    '約分の正確な場所を引き出せるように，わざわざif文を使って確実に
    Public Function dotsu(ByVal sss As String) As Integer
        Dim kakeru, waru, plus, minus, kakko1, kakko2, hankaku As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        Dim enzan As Integer
        enzan = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer
        kigou = minus + kakko1 + kakko2
        hankaku = countchar(sss, " ")
        Dim zenkaku As Integer
        zenkaku = countchar(sss, "　")
        Dim mozisu As Integer
        mozisu = sss.Length - enzan - kigou - hankaku - zenkaku
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function
    '数字が整数のもの…ルート外一個，ルート内一個
    Public Function rutonaka2(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugo As Integer, ByVal sn As String) As Integer
        Dim tx1 As String '描く文字
        Dim tba As Object 'sn.length計算用の数
        If sn = "" Then '文字が無ければスルー
            rutonaka2 = 0
        Else
            If fugo = -1 Then 'マイナスの時
                tx1 = "(-" & sn & ")"
                tba = -4 'tx1を代数計算用の変数.長さ１つ事に＋27するため
            Else 'マイナス以外の時
                tx1 = sn
                tba = 14
            End If
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)

            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(tx1, fnbig, Brushes.Black, 38, 0)
            g.DrawString("2", fnsisu, Brushes.Black, 27 * tx1.Length + 38 - 8 + tba, 6) '指数

            '   以前からんでいたルートの横棒が作るベクトルが解説に利用できる
            g.DrawLine(rutopen, 38, 5, 27 * tx1.Length + 20 + 38 + tba, 5)

            '書き込み
            ggb.DrawImage(mgaa, itix, itiy)

            '矢印用のベクトルの終点を返す
            Dim tx3 As Integer
            tx3 = 38 + 27 * tx1.Length + 11 + tba
            rutonaka2 = tx3
            Exit Function
        End If
    End Function
    '数字が分数のもの…ルート外一個，ルート内二個
    Public Function rutobun2(ByVal itix As Integer, ByVal itiy As Integer, ByVal usn As String, ByVal ssn As String) As Integer
        If usn = "" Or ssn = "" Then '文字が無ければスルー
            rutobun2 = 0
            Exit Function
        Else
            Dim furi As Integer
            Dim txmax As String
            If usn.Length > ssn.Length Then
                txmax = usn
            Else
                txmax = ssn '幅を考えるために余分
            End If
            furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2
            gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

            If usn.Length > ssn.Length Then '計算の結果分母が大きく，そこにあわせる場合
                gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
                gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
                gb.DrawString("√", fnbig, Brushes.Black, furi, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 56)
                gb.DrawLine(rutopen, 38 + furi, 60, 27 * ssn.Length + 20 + 38 + furi, 60)
            Else
                gb.DrawString("√", fnbig, Brushes.Black, furi, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 1)
                gb.DrawLine(rutopen, 38 + furi, 5, 27 * usn.Length + 20 + 38 + furi, 5)
                gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
                gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
            End If

            ' The fraction bar spans the longer part plus margins; the returned width uses the
            ' same longer length.
            gb.DrawLine(rutopen, 5, 53, 27 * txmax.Length + 20 + 38 + 10, 53)
            ggb.DrawImage(mgbb, itix, itiy)
            '矢印用のベクトルの終点を返す
            rutobun2 = 38 + 27 * txmax.Length + 20
        End If
    End Function

    '曖昧だ，面倒だ…たぶんルート外に符号数字があった場合に使う
    Public Function rutosoto(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        If ssn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)

            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
            Dim ss As String '×を入れるかどうか
            Dim kukan As Integer '指数が存在するときの指数分の空きスペース
            If sisu > 1 Then
                kukan = 22
                g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6) '指数
            Else
                kukan = 0
            End If


            If nsn = "" Then
                ss = ""
                kukan = -10
            Else
                ss = "×" & nsn '数字を文字化，負荷軽くする為
            End If
            g.DrawString(ss, fnbig, Brushes.Black, 27 * ssn.Length + 38 + kukan, 0)

            g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 82 + kukan + 27 * ssn.Length, 5)
            ggb.DrawImage(mgaa, itix, itiy)

            Return 38 + 27 * ss.Length + 34 + kukan + 27 * ssn.Length
        End If
    End Function
    '外数の追記でそれ専用，同じ数字の場合は省略する
    Public Function rutosoto2(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        Else
            Dim tx1 As String
            tx1 = nsn & "×" & ssn
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)

            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(tx1, fnbig, Brushes.Black, 38, 0)
            Dim lkukan As Integer
            '指数追記
            If sisu > 1 Then
                lkukan = 7
                g.DrawString("2", fnsisu, Brushes.Black, 27 * tx1.Length + 20 + 38 + 7 + lkukan, 6) '指数
            Else
                lkukan = 0
            End If
            g.DrawLine(rutopen, 38, 5, 27 * tx1.Length + 20 + 38 + 7 + 20 + 1 + lkukan, 5)
            ggb.DrawImage(mgaa, itix, itiy)

            Return 38 + 27 * tx1.Length + 10 + 18 + 10 + lkukan
        End If
    End Function

    '数字が整数の内部だけに存在するパターン
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
            g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            Return 38 + 27 * sn.Length + 10
        End If
    End Function
    'kakko（）に関するルート
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            Dim fm As Integer
            If fugoa = -1 Then
                g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
                fm = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
                fm = 0
            End If
            g.DrawString(sn, fnbig, Brushes.Black, 53 + fm, 0)
            g.DrawLine(rutopen, 58 + fm, 5, 27 * sn.Length + 20 + 53 + fm, 5)
            g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + fm, 0)

            If sisu > 1 Then
                g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 20 + 35 + fm, 0) 'フォントサイズ20・指数
                rutokakko = 38 + 27 * sn.Length + 20 + 45 + fm  ' 15離す
                ggb.DrawImage(mgaa, itix, itiy)
                Exit Function
            Else
                rutokakko = 38 + 27 * sn.Length + 20 + 25 + fm
                ggb.DrawImage(mgaa, itix, itiy)
                Exit Function
            End If
        End If
    End Function

    'てきとう
    'は文字の長い方に合わせよう
    '元の数字を図示するのは止める
    Public Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim furi As Integer
        Dim txmax As String
        If usn.Length > ssn.Length Then
            txmax = usn
        Else
            txmax = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gb.DrawImage(mgaa, 0, 0, 350, 160)
            gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
            gb.DrawLine(rutopen, 38 - 3, 5, 27 * txmax.Length + 20 + 38, 5)
            gb.DrawLine(rutopen, 43 - 3, 54, 27 * txmax.Length + 20 + 35, 54)

            '公式文字．＿．
            furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2 '小さい方の開始点が真ん中から外れるずれる長さ
            If usn.Length > ssn.Length Then 'usnの方が大きく開始位置をssnの開始位置が文字数に応じてずれる
                gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi, 50)
            Else 'ssnの方が大きく開始位置が文字数に応じてずれる
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
            End If

            ggb.DrawImage(mgbb, itix, itiy)
            Return 38 + 27 * txmax.Length + 20 - 5
        End If
    End Function
    ''' <summary>
    ''' Parenthesised version of rutobun. The ")" is drawn in mgaa before stretching so it spans
    ''' both lines, and a "-" is added between "(" and the root when fugoa = -1, with fm shifting
    ''' the layout 30 px right or 2 px left. For usn = "2", ssn = "3", fugoa = 1, sisu = 1 it
    ''' returns 38+27+20+33-2 = 116.
    ''' </summary>
    Public Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim furi As Integer
        Dim txmax As String

        If usn.Length > ssn.Length Then
            txmax = usn
        Else
            txmax = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            Dim fm As Integer
            Dim rightpos As Integer
            If fugoa = -1 Then
                g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
                fm = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
                fm = -2
            End If
            rightpos = 38 + 27 * txmax.Length + 17 + 20 + fm
            g.DrawString(")", fnbig, Brushes.Black, rightpos, 0)
            gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gb.DrawImage(mgaa, 0, 0, 350, 160)
            If fugoa = -1 Then
                gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
            End If
            gb.FillRectangle(Brushes.White, 56 + fm, 0, 45, 20)
            gb.DrawLine(rutopen, 3 + 50 + fm, 5, 27 * txmax.Length + 20 + 50 + 8 + fm, 5)
            gb.DrawLine(rutopen, 8 + 2 + 50 + fm, 54, 27 * txmax.Length + 20 + 55 + fm, 54)

            '公式文字．＿．
            furi = Math.Abs(usn.Length - ssn.Length) * 27 / 2 '小さい方の開始点が真ん中から外れるずれる長さ
            If usn.Length > ssn.Length Then 'usnの方が大きく開始位置をssnの開始位置が文字数に応じてずれる
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + 20 + fm, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + furi + 20 + fm, 50)
            Else 'ssnの方が大きく開始位置が文字数に応じてずれる
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + furi + 20 + fm, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 20 + fm, 50)
            End If
            ' An exponent above 1 is written as its value beside the closing parenthesis and
            ' widens the returned end by 7 px.
            If sisu > 1 Then
                gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * txmax.Length + 20 + 35 + fm, 0)  'フォントサイズ20・指数
                rutobunkakko = 38 + 27 * txmax.Length + 20 + 40 + fm  '5離す
                ggb.DrawImage(mgbb, itix, itiy)
                Exit Function
            Else
                rutobunkakko = 38 + 27 * txmax.Length + 20 + 33 + fm
                ggb.DrawImage(mgbb, itix, itiy)
                Exit Function
            End If
        End If
    End Function
End Class
