''' <summary>
''' Draws square-root identities as images. Each helper paints one radical expression onto a scratch
''' bitmap and pastes it at a given x,y on the shared canvas rutovas. It then returns the width it
''' used, so the caller can place the next symbol after it. Button1 builds one identity per row on
''' that canvas and scales the whole canvas into a 450x500 bitmap at y steps of 40, which
''' PictureBox1 then shows. Helpers share the scratch bitmaps, so each clears its scratch before
''' drawing and pastes it before the next helper runs.
''' </summary>
Public Class Form64
    ''' <summary>
    ''' Composition canvas for one row, drawn through ggb; Button1 scales all 1000x400 of it into
    ''' the output bitmap.
    ''' </summary>
    Dim rutovas As Bitmap = New Bitmap(1000, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)

    ''' <summary>
    ''' Scratch bitmap for single-line radicals (80 high), drawn through g. Every one-line helper
    ''' clears and overwrites it, so its content holds only until the next helper call.
    ''' </summary>
    Dim mgaa As Bitmap = New Bitmap(1000, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)

    ''' <summary>
    ''' Scratch bitmap for two-line fraction radicals (160 high), drawn through gb and used by
    ''' rutobun and rutobun2.
    ''' </summary>
    Dim mgbb As Bitmap = New Bitmap(1000, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    ''' <summary>
    ''' fnbig draws radicals, operands and operators. The factor 27 used throughout is treated as
    ''' this font's per-character advance when sizing bars and returned widths; fnsisu draws
    ''' exponents.
    ''' </summary>
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)
    ''' <summary>
    ''' A 4-pixel pen for radical overbars and fraction lines.
    ''' </summary>
    Dim rutopen As Pen = New Pen(Color.Black, 4)

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A fresh output bitmap on each click; rows are stacked in it from the top down.
        Dim mog64 As Bitmap = New Bitmap(450, 500)
        Dim gg64 As Graphics = Graphics.FromImage(mog64)
        gg64.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)

        ' Each row clears the canvas, draws at x=0, then scales the full canvas to 350x200 at the
        ' next y. A later paste's white band covers everything below its y, so rows must be pasted
        ' top-down or later rows would be hidden.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)

        Dim itnext, kigo1x As Integer

        Dim moji As String
        moji = "a＞0, b＞0のとき"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        gg64.DrawImage(rutovas, 20, 0, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' rutokakko returns the width it used, 130 for "a" with exponent 2 (38+27+65), so " = a"
        ' starts just past the exponent.
        itnext = rutokakko(0, 0, 0, "a", 2) : moji = " = a"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        gg64.DrawImage(rutovas, 50, 40, 350, 200)
        'これでa=aの事実が表せました。

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' Sign -1 adds a 30-pixel shift for the minus, so the returned width becomes 160.
        itnext = rutokakko(0, 0, -1, "a", 2) : moji = " = a"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        gg64.DrawImage(rutovas, 50, 80, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' With sign 1, rutonaka2 returns 38+27+11+14 = 90 for "a".
        itnext = rutonaka2(0, 0, 1, "a") : moji = " = a"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        gg64.DrawImage(rutovas, 50, 120, 350, 200)

        ' Only the top 100 rows are cleared; the rows below are still white from the earlier
        ' 300-row clears.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)

        ' Widths are relative to each helper's own x, so the caller adds the offsets. ruto("a")
        ' returns 75, so × goes at 85; ruto("b") at 135 also returns 75, giving kigo1x 135. So =
        ' lands at 85+135 = 220 and √ab at 270.
        itnext = ruto(0, 0, "a") + 10
        moji = "×"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        kigo1x = ruto(itnext + 50, 0, "b") + 60
        moji = "="
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext + kigo1x, 0)
        ruto(itnext + kigo1x + 50, 0, "ab")
        gg64.DrawImage(rutovas, 50, 160, 350, 200)
        'a√ × b√ = abの事実が表せました。

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ' rutosoto3("b","a",2) draws a with exponent 2, then b, under one radical and returns 148.
        ' So = sits at 158, a at 218 and √b at 248.
        itnext = rutosoto3(0, 0, "b", "a", 2) + 10
        moji = "="
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext, 0)
        moji = "a"
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext + 60, 0)
        'aを平方根のなかに戻し，＜ab＞を作る。
        ruto(itnext + 60 + 30, 0, "b")
        gg64.DrawImage(rutovas, 50, 200, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ' Clears 160 rows because rutobun2 and rutobun paste the taller mgbb scratch.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ' For one-letter a and b, rutobun2 returns 85. The = is lowered to y 25 to sit at the
        ' fraction line, and the single-root fraction starts at 145.
        itnext = rutobun2(0, 0, "a", "b")
        moji = "="
        ggb.DrawString(moji, fnbig, Brushes.Black, itnext + 20, 25)
        rutobun(itnext + 60, 0, "a", "b")
        gg64.DrawImage(rutovas, 50, 240, 350, 200)
        'a/b√ = √(a/b)の事実が表せました。
        gg64.Dispose()
        ' Releases the previous click's bitmap before the PictureBox takes the new one.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = mog64

    End Sub

    ''' <summary>
    ''' Draws one radical over a whole fraction, with the numerator at y 3 and the denominator at y
    ''' 50. Returns 38 + 27×longer length + 15, e.g. 80 for one-letter parts. Returns 0 only when
    ''' both strings are empty, and by then mgbb has already been cleared.
    ''' </summary>
    Public Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        '分数の関わるルートを作る
        'itixは，スタート位置で，itiyは，縦の位置
        '27の部分は変更できる。
        Dim itix2 As Integer
        Dim hensa As Integer
        Dim ltnagai As String
        If usn.Length > ssn.Length Then
            ltnagai = usn
        Else
            ltnagai = ssn
        End If

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 160)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        '真ん中に棒を作ります。
        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Stretches the 80-high scratch to 160, so the √ glyph spans both numerator and
        ' denominator.
        gb.DrawImage(mgaa, 0, 0, 1000, 160)
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        '(必要な文字数を揃えることができるだけの長さ)ことになる。
        gb.DrawLine(rutopen, 35, 5, 27 * ltnagai.Length + 20 + 38, 5)
        ' The overbar at y 5 and the fraction line at y 54 are both sized to the longer string.
        gb.DrawLine(rutopen, 40, 54, 27 * ltnagai.Length + 20 + 35, 54)

        '分母と分子の数字の位置調整
        hensa = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        ' hensa shifts the shorter string right by half the width difference to center it. The
        ' division is fractional and rounds on assignment, so a one-character difference gives
        ' 13.5, rounded to 14.
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + hensa, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + hensa, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If

        ggb.DrawImage(mgbb, itix, itiy)

        itix2 = 38 + 27 * ltnagai.Length + 15
        Return itix2

    End Function
    ''' <summary>
    ''' Draws a fraction whose numerator and denominator each sit under their own √. The shorter
    ''' part and its √ are shifted right by hensa, and a fraction line at y 53 spans the longer
    ''' part. Returns 0 if either string is empty, else 38 + 27×longer length + 20.
    ''' </summary>
    Public Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        'ルートの分数の上にルートの書き方
        'itixは，スタート位置で，itiyは，縦の位置
        '27の部分は変更できる。
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        Dim itix2 As Integer
        Dim hensa As Integer
        Dim ltnagai As String
        If usn.Length > ssn.Length Then
            ltnagai = usn
        Else
            ltnagai = ssn
        End If

        ' Same centering offset as in rutobun; equal lengths give 0 and take the else branch.
        hensa = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)

            gb.DrawString("√", fnbig, Brushes.Black, hensa, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + hensa, 56)
            gb.DrawLine(rutopen, 38 + hensa, 60, 27 * ssn.Length + 20 + 38 + hensa, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, hensa, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + hensa, 1)
            gb.DrawLine(rutopen, 38 + hensa, 5, 27 * usn.Length + 20 + 38 + hensa, 5)

            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)

        End If

        '分数線
        gb.DrawLine(rutopen, 5, 53, 27 * ltnagai.Length + 20 + 38 + 10, 53)

        ggb.DrawImage(mgbb, itix, itiy)

        itix2 = 38 + 27 * ltnagai.Length + 20
        Return itix2

    End Function

    ''' <summary>
    ''' Draws √(nsn×ssn), with a small 2 after the bar when sisu &gt; 1, which adds 7 to the bar and
    ''' the return. For "a","b",2, moji has length 3: the 2 is at 153, the bar ends at 174, and the
    ''' return is 164. Returns 0 if either string is empty.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        'ルートの中に前にある書き方
        'itixは，スタート位置で，itiyは，縦の位置
        '27の部分は変更できる。
        Dim moji As String
        Dim bun As Integer
        Dim sisuix As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If

        moji = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(moji, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            sisuix = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * moji.Length + 20 + 38 + 7 + sisuix, 6)
        Else
            sisuix = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * moji.Length + 20 + 38 + 28 + sisuix, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        bun = 38 + 27 * moji.Length + 10 + 18 + 10 + sisuix
        Return bun
    End Function

    ''' <summary>
    ''' Draws the heading on the shared canvas and shows it, scaled to 400x300, in PictureBox2.
    ''' </summary>
    Private Sub Form64_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim moji As String
        Dim mog64 As Bitmap = New Bitmap(450, 500)
        Dim gg64 As Graphics = Graphics.FromImage(mog64)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)

        moji = "　平方根計算の基本規則"
        ggb.DrawString(moji, fnbig, Brushes.Fuchsia, 0, 0)

        gg64.DrawImage(rutovas, 0, 0, 400, 300)

        PictureBox2.Image = mog64

    End Sub

    ''' <summary>
    ''' Draws √sn with a bar from x 38 to 27×length+58 and returns 38+27×length+10, e.g. 102 for
    ''' "ab". An empty string draws nothing and returns 0.
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer

        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)

        ggb.DrawImage(mgaa, itix, itiy)
        Dim bun As Integer = 38 + 27 * sn.Length + 10
        Return bun
    End Function

    ''' <summary>
    ''' Draws (√sn1×√sn2), with a small 2 after the parenthesis when sisu is 2 or more. Positions
    ''' chain off nagasa. For "a","b": ×√ starts at 87, b at 177, the second bar runs 175–224 and )
    ''' is at 221. The return is 271 with the exponent and 251 without.
    ''' </summary>
    Public Function rutokakko3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sisu As Integer) As Integer
        If sn1 = "" Or sn2 = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn1, fnbig, Brushes.Black, 53, 0)
        g.DrawLine(rutopen, 58, 5, 27 * sn1.Length + 73, 5)
        Dim nagasa As Integer = 27 * sn1.Length + 60
        g.DrawString("×√", fnbig, Brushes.Black, nagasa, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, nagasa + 90, 0)
        nagasa = nagasa + 72
        Dim bun As Integer = 27 * sn2.Length + nagasa
        g.DrawLine(rutopen, nagasa + 16, 5, bun + 38, 5)
        g.DrawString(")", fnbig, Brushes.Black, bun + 35, 0)
        If sisu < 2 Then
            bun = bun + 65
        Else
            g.DrawString("2", fnsisu, Brushes.Black, bun + 60, 0)
            bun = bun + 85
        End If

        ggb.DrawImage(mgaa, itix, itiy)

        Return bun
    End Function
    ''' <summary>
    ''' Draws (√sn), or (-√sn) when fugoa is -1, which shifts everything after the opening glyphs 30
    ''' pixels right. The return counts 65 past the text when an exponent is drawn and 45 without,
    ''' plus that shift.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        'ルートの中に1つあって，ルート内(-√)があります。かっこ内は，sn文字の長さ,かっこの次にsisuの数があります。fugoaは，符号です。
        Dim bun As Integer
        Dim left As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)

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
            ' sisu is an Integer passed where a string is drawn, so its digits are printed as the
            ' exponent.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + left, 0)
            bun = 38 + 27 * sn.Length + 65 + left
        Else
            bun = 38 + 27 * sn.Length + 45 + left
        End If

        ggb.DrawImage(mgaa, itix, itiy)

        Return bun

    End Function

    ''' <summary>
    ''' Draws √ of ssn, an optional small 2, then ×nsn. When the exponent is drawn, sisuix widens
    ''' the bar and the return by 22. An empty nsn sets sisuix to -10 whatever sisu was, shortening
    ''' both. For ssn "a", nsn "b", sisu 2: the 2 is at 72, ×b at 87, and the return is 175.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        'ルートの中に前にある書き方
        'itixは，スタート位置で，itiyは，縦の位置
        '27の部分は変更できる。
        Dim moji As String
        Dim bun As Integer
        Dim sisuix As Integer
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        If sisu > 1 Then
            sisuix = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            sisuix = 0
        End If

        If nsn = "" Then
            moji = ""
            sisuix = -10
        Else
            moji = "×" + nsn
        End If
        g.DrawString(moji, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisuix, 0)

        g.DrawLine(rutopen, 38, 5, 27 * moji.Length + 82 + sisuix + 27 * ssn.Length, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        bun = 38 + 27 * moji.Length + 34 + sisuix + 27 * ssn.Length
        Return bun
    End Function

    ''' <summary>
    ''' Draws √ of sn, or of (-sn) when fugo is -1, always with a small 2 after it. fugoix moves the
    ''' 2, the bar and the width by -4 for the parenthesized form and by +14 otherwise. Returns 90
    ''' for "a" and 153 for "(-a)"; an empty sn draws nothing and returns 0.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        'ルートの中に文字が存在(-)有り
        Dim moji As String
        Dim bun As Integer
        Dim kotaix As Integer
        Dim fugoix

        If sn = "" Then
            kotaix = 0
        Else
            If fugo = -1 Then
                moji = "(-" & sn & ")"
                fugoix = -4
            Else
                moji = sn
                fugoix = 14
            End If

            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(moji, fnbig, Brushes.Black, 38, 0)
            g.DrawString("2", fnsisu, Brushes.Black, 27 * moji.Length + 38 - 8 + fugoix, 6)
            g.DrawLine(rutopen, 38, 5, 27 * moji.Length + 20 + 38 + fugoix, 5)

            ggb.DrawImage(mgaa, itix, itiy)

            bun = 38 + 27 * moji.Length + 11 + fugoix

            kotaix = bun
        End If
        Return kotaix

    End Function

    ''' <summary>
    ''' Works like rutosoto but without the × sign. The exponent offset is 12, nsn is placed 15
    ''' further right, and 10 more is added to the return. "a" with exponent 2 followed by "b"
    ''' returns 148.
    ''' </summary>
    Public Function rutosoto3(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        'ルートの中に前にある書き方
        'itixは，スタート位置で，itiyは，縦の位置
        '27の部分は変更できる。
        Dim moji As String
        Dim bun As Integer
        Dim sisuix As Integer
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        If sisu > 1 Then
            sisuix = 12
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + sisuix, 6)
        Else
            sisuix = 0
        End If

        If nsn = "" Then
            moji = ""
            sisuix = -10
        Else
            moji = nsn
        End If
        g.DrawString(moji, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisuix + 15, 0)

        g.DrawLine(rutopen, 38, 5, 27 * moji.Length + 80 + sisuix + 27 * ssn.Length, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        bun = 38 + 27 * moji.Length + 34 + sisuix + 27 * ssn.Length + 10
        Return bun
    End Function

    ''' <summary>
    ''' Shows Form16 and leaves this form open.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form16.Show()
    End Sub
End Class
