''' <summary>
''' Draws step-by-step derivations of products of square roots as pictures, one row per step. On
''' load it scales Form51's image into a banner and calls jyouhou to draw the rule card √a×√b=√ab.
''' Button1 reads the problem values and pattern number from Form51 and builds each row on the strip
''' rutovas through the helper functions. Each helper paints into scratch bitmap mgaa or mgbb,
''' copies it onto rutovas at the given x, and returns a width so the caller can place the next
''' symbol. The strip is then copied into canvas at y 15, 70, 125, 180 or 235 with an "=" label
''' beside it, so rutovas must be cleared to white before each new row.
''' </summary>
Public Class Form53
    ''' <summary>
    ''' Result image shown in PictureBox1; rows are stacked into it from Button1 and it is not
    ''' cleared between clicks.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' One-row staging strip: helpers copy their finished symbol into it through ggb at a
    ''' caller-chosen x, and Button1 or jyouhou clears its top band before reusing it.
    ''' </summary>
    Dim rutovas As New Bitmap(550, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)

    ''' <summary>
    ''' mgaa (550×80) is scratch for a one-line radical; mgbb (550×160) holds the two-line fraction
    ''' forms. Every helper repaints its scratch before drawing, so nothing survives between calls.
    ''' </summary>
    Dim mgaa As New Bitmap(550, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    Dim mgbb As New Bitmap(550, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    ''' <summary>
    ''' Banner target for Form51's picture; the source is drawn at 300×60, so only the part that
    ''' fits 214×57 is kept.
    ''' </summary>
    Dim img13 As New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)

    ''' <summary>
    ''' Width arithmetic in the helpers assumes roughly 27 px per character of this 40 pt font;
    ''' fnsisu supplies the small exponent "2".
    ''' </summary>
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Pen for the radical's overline and fraction bars.
    ''' </summary>
    Dim rutopen As Pen = New Pen(Color.Black, 4)

    Dim fnt As Font = New Font("ＭＳ Ｐゴシック", 40) 'フォントオブジェクトの作成
    Dim fnt2 As Font = New Font("ＭＳ Ｐゴシック", 20) 'フォントオブジェクトの作成
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18) 'フォントオブジェクトの作成

    Dim sosu(26) As Integer
    Dim rnd As New Random()
    Dim fatai As Integer

    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Copying into a new Bitmap lets the copy be disposed right after drawing, since g13 keeps
        ' only the drawn pixels in img13.
        Dim a As Bitmap = New Bitmap(Form51.PictureBox1.Image)
        g13.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g13.DrawImage(a, 0, 0, 300, 60)
        a.Dispose()
        PictureBox2.Image = img13
        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""

        jyouhou()

    End Sub
    'ベータバージョン　３
    'ルート中恒等して掛け算
    '根号の最後の数字1を省略していることを前提とする
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Values come from Form51 on every click; itix carries the x position where the next
        ' symbol on the current row starts.
        Dim fa1 As Integer = Form51.fa1
        Dim fa2 As Integer = Form51.fa2
        Dim ba1 As Integer = Form51.ba1
        Dim monpattern As Integer = Form51.monpattern
        Dim f1 As String = Form51.f1
        Dim f2 As String = Form51.f2
        Dim b1 As String = Form51.b1
        Dim itix As Integer

        ' Only the top 80 px band is whitened because single-line helpers draw at most 80 px tall;
        ' the 1000 width simply overruns the 550 px strip.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        Select Case monpattern
            Case 1
                ' Rows read √(f×f), √f×√f, (√f)², f. With f1 = "3", rutosoto draws √3×3 as √
                ' followed by "3" and "×3".
                rutosoto(0, 0, f1, f1, 0)
                ' Scaling the 550×400 strip to 320×250 shrinks an 80 px band to 50 px, so the 55
                ' px row spacing keeps rows from overlapping.
                gg.DrawImage(rutovas, 0, 15, 320, 250)
                Label1.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' ruto returns 38+27×len+10; for "3" that is 75, so × goes at 75 and the second
                ' root starts at 125.
                itix = ruto(0, 0, f1)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ruto(itix + 50, 0, f1)
                gg.DrawImage(rutovas, 0, 70, 320, 250)
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' fugoa 1 and sisu 2 give the bracketed root with exponent, (√f)².
                rutokakko(0, 0, 1, f1, 2)
                gg.DrawImage(rutovas, 0, 125, 320, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f1, fnbig, Brushes.Black, 0, 0)
                gg.DrawImage(rutovas, 0, 180, 320, 250)
            Case 2
                ' Rows read √(f×f), √((-1)×fa1×(-1)×fa1), √(fa1×fa1), (√fa1)², fa1.
                rutosoto2(0, 0, "(" + f1 + ")", "(" + f1 + ")", 0)
                gg.DrawImage(rutovas, 0, 15, 320, 250)
                Label1.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' The four factors share one radical; brackets in "(-1)" are narrowed by ruto4's
                ' bracket correction.
                itix = ruto4(0, 0, "(-1)", fa1.ToString, "(-1)", fa1.ToString)
                gg.DrawImage(rutovas, 0, 70, 320, 250)
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                rutosoto2(0, 0, fa1.ToString, fa1.ToString, 0)
                gg.DrawImage(rutovas, 0, 125, 320, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                rutokakko(0, 0, 1, fa1.ToString, 2)
                gg.DrawImage(rutovas, 0, 180, 320, 250)
                Label4.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(fa1.ToString, fnbig, Brushes.Black, 0, 0)
                gg.DrawImage(rutovas, 0, 235, 320, 250)
            Case 3
                ' Rows read √(f×f×b1), √(f²)×√b1, f√b1.
                ruto3(0, 0, f1, f1, b1)
                gg.DrawImage(rutovas, 0, 15, 320, 250)
                Label1.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' rutonaka2 draws √f² and returns its width, which places the × and then √b1.
                itix = rutonaka2(0, 0, 1, f1)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ruto(itix + 50, 0, b1)
                gg.DrawImage(rutovas, 0, 70, 320, 250)
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' Coefficient width is 27 px per character plus a 10 px gap, e.g. 37 for "3".
                itix = f1.Length * 27 + 10
                ggb.DrawString(f1, fnbig, Brushes.Black, 0, 0)
                ruto(itix, 0, b1)
                gg.DrawImage(rutovas, 0, 125, 320, 250)
            Case 4
                ' Case 4 rebuilds f1 from fa1 and keeps f2 as the outside coefficient; rows read
                ' f2×√(fa1×fa1×b1), f2×√fa1²×√b1, f2×fa1×√b1, then (fa1×fa2)√b1.
                f1 = fa1.ToString
                ' itix is the width of f2 alone, so the first × sits right after it and the
                ' radical starts 50 px later.
                itix = f2.Length * 27
                ggb.DrawString(f2, fnbig, Brushes.Black, 0, 0)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ruto3(itix + 50, 0, f1, f1, b1) '根号内は普通の形
                gg.DrawImage(rutovas, 0, 15, 320, 250)
                Label1.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f2, fnbig, Brushes.Black, 0, 0)                'パターン2　a*b*√c
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ' itiy2 is measured from itix+50, so later positions add itix, itiy2 and 50 again.
                Dim itiy2 = rutonaka2(itix + 50, 0, 1, f1) '根号内は普通の
                ggb.DrawString("×", fnbig, Brushes.Black, itix + itiy2 + 50, 0)
                ruto(itix + itiy2 + 100, 0, b1)
                gg.DrawImage(rutovas, 0, 70, 320, 250)
                Label2.Text = "="                                                  'パターン3　a√b * c√b
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(f2, fnbig, Brushes.Black, 0, 0)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ggb.DrawString(f1, fnbig, Brushes.Black, itix + 55, 0)
                ' Width of f1 plus a 10 px gap plus 40 px of space before the next ×.
                itiy2 = f1.Length * 27 + 10 + 40
                ggb.DrawString("×", fnbig, Brushes.Black, itix + itiy2, 0)
                ruto(itix + itiy2 + 55, 0, b1)
                gg.DrawImage(rutovas, 0, 125, 320, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ' The final coefficient is the product fa1*fa2, so its width comes from that
                ' product's digits, not from f2.
                itix = (fa1 * fa2).ToString.Length * 27 + 10
                ggb.DrawString((fa1 * fa2).ToString, fnbig, Brushes.Black, 0, 0)      'パターン4　a√b *c√b * d√b
                ruto(itix, 0, b1)
                gg.DrawImage(rutovas, 0, 180, 320, 250)
        End Select
        ' Canvas is reassigned so the PictureBox shows the rows drawn in this click.
        PictureBox1.Image = canvas
    End Sub
    ''' <summary>
    ''' Builds the blue rule card √a×√b=√ab in a local 200×100 bitmap, using rutovas as staging and
    ''' clearing it afterwards. The rule is laid out left to right from the returned widths, scaled
    ''' into the card, then blue bands are painted over parts of it.
    ''' </summary>
    Public Sub jyouhou()
        Dim canvas2 As New Bitmap(200, 100)
        Dim gg2 As Graphics = Graphics.FromImage(canvas2)
        Label6.Text = "平方根の乗法"
        Label7.Text = "a>0,b>0のとき"

        gg2.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, PictureBox3.Height)

        ggb.FillRectangle(Brushes.White, 0, 0, 150, 100)
        ' ruto returns a width relative to its own start: "a" gives 75, × is at 75, √b starts at
        ' 125 and returns 75 again, so "=" lands at 75+75+80 = 230 and √ab at 270.
        Dim itix As Integer = ruto(0, 0, "a")
        ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
        Dim itix2 As Integer = ruto(itix + 50, 0, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, itix + itix2 + 80, 0)
        ruto(itix + itix2 + 120, 0, "ab")

        gg2.DrawImage(rutovas, 5, 5, 150, 220)
        gg2.FillRectangle(Brushes.Blue, 0, 40, PictureBox3.Width, 50)
        gg2.FillRectangle(Brushes.Blue, 135, 0, 140, 60)                 'パターン4

        gg2.Dispose()
        PictureBox3.Image = canvas2
        ' Leaves the strip white so Button1's first row does not pick up the rule card.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    ''' <summary>
    ''' Counts occurrences by deleting them and comparing lengths, e.g. "3×4×5" with "×" gives 5−3 =
    ''' 2; for a multi-character ssc the result is length × occurrences.
    ''' </summary>
    Function countchar(ByVal ss As String, ByVal ssc As String) As Integer

        Dim asc As String = ss.Replace(ssc, "")
        Dim itasu As Integer = ss.Length - asc.Length
        Return itasu
    End Function

    '小数点の位置を調整する関数
    '"-"2000以下だと小さくなる
    Function dotsu(ByVal sss As String) As Integer
        ' Estimates the pixel width of an expression by character class: 30 per plain character,
        ' 31 per ×, ÷ or full-width ＋, 18 per "-" or bracket, 15 per half-width space, 40 per
        ' full-width space, plus 7. An ASCII "+" is counted as a plain character. Example
        ' "(-3)×2": 2 plain, 1 operator, 3 symbols gives 60+31+54+7 = 152.
        Dim kakeru As Integer = countchar(sss, "×")
        Dim waru As Integer = countchar(sss, "÷")
        Dim plus As Integer = countchar(sss, "＋")

        Dim enzan As Integer = kakeru + waru + plus
        Dim minus As Integer = countchar(sss, "-")
        Dim kakko1 As Integer = countchar(sss, "(")
        Dim kakko2 As Integer = countchar(sss, ")")

        Dim kigou As Integer = minus + kakko1 + kakko2

        Dim hankaku As Integer = countchar(sss, " ")
        Dim zenkaku As Integer = countchar(sss, "　")

        Dim mozisu As Integer = sss.Length - enzan - kigou - hankaku - zenkaku

        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7    '7は整理番号

    End Function

    ''' <summary>
    ''' Draws √sn with a small "2" exponent; fugo −1 wraps the radicand as "(-sn)" and pulls the
    ''' marks 4 px left instead of 14 px right. For "3" with fugo 1, the "2" sits at 71, the bar
    ''' ends at 99, and the return is 38+27+11+14 = 90. An empty sn draws nothing and returns 0.
    ''' </summary>
    Function rutonaka2(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugo As Integer, ByVal sn As String) As Integer
        If sn = "" Then Return 0
        Dim sn1 As String
        Dim sn1size As Object
        If fugo = -1 Then
            sn1 = "(-" & sn & ")"
            sn1size = -4
        Else
            sn1 = sn
            sn1size = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn1, fnbig, Brushes.Black, 38, 0)

        g.DrawString("2", fnsisu, Brushes.Black, 27 * sn1.Length + 38 - 8 + sn1size, 6)      '根号内の長さに合わせてルートの文字と基線を合わせている
        g.DrawLine(rutopen, 38, 5, 27 * sn1.Length + 20 + 38 + sn1size, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 27 * sn1.Length + 11 + sn1size
        rutonaka2 = anotheritix
    End Function

    ''' <summary>
    ''' Draws √usn stacked over √ssn with a fraction bar, all in mgbb, so mgaa is untouched. The
    ''' shorter root is shifted right by half the length difference times 27: "12" over "3" gives
    ''' 13.5, stored as 14 in the Integer. The return, 38+27×longer length+20, is 112 here.
    ''' </summary>
    Function rutobun2(ByVal itix As Integer, ByVal itiy As Integer, ByVal usn As String, ByVal ssn As String) As Integer 'u分子上に来る根号中の数字、ss分子下に来る根号の中の数字
        If usn = "" Or ssn = "" Then Return 0
        Dim as1 As Integer
        Dim fnbu As String
        If usn.Length > ssn.Length Then
            fnbu = usn
        Else
            fnbu = ssn
        End If
        as1 = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        Me.gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, as1, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + as1, 56)
            gb.DrawLine(rutopen, 38 + as1, 60, 27 * ssn.Length + 20 + 38 + as1, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, as1, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + as1, 1)
            gb.DrawLine(rutopen, 38 + as1, 5, 27 * usn.Length + 20 + 38 + as1, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * fnbu.Length + 20 + 38 + 10, 53) '10は整理番号
        ggb.DrawImage(mgbb, itix, itiy)
        rutobun2 = 38 + 27 * fnbu.Length + 20 'isizeではない

    End Function

    'usnルートの外にくる数i値sn0は例外　ssnルート中の数値
    Function rutosoto(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        ' Draws √(ssn×nsn), with the radicand first. For f1 = "3", "×3" starts at 65, the bar ends
        ' at 163, and 153 is returned. sisu > 1 adds the exponent "2" and pushes the rest 22 px
        ' right. An empty nsn uses −10 so the width formula still holds without the × text.
        If ssn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        Dim sn1 As String
        Dim sisusize As Integer
        If sisu > 1 Then
            sisusize = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6) '7は番号の関係
        Else
            sisusize = 0
        End If
        If nsn = "" Then
            sn1 = ""
            sisusize = -10                                '外にくる数字があった場合120あたりと×マークが省略されるので代用している　"-"があると小さく"+"があると大きく
        Else
            sn1 = "×" & nsn
        End If
        g.DrawString(sn1, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisusize, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn1.Length + 82 + sisusize + 27 * ssn.Length, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 27 * sn1.Length + 14 + 20 + sisusize + 27 * ssn.Length
        rutosoto = anotheritix                                                         '-10のおかげで再計算はこれでいい
    End Function

    'usnルートの外にくる数i値sn0は例外　ssnルート中の数値
    Function rutosoto2(ByVal itix As Integer, ByVal itiy As Integer, ByVal nsn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        ' Joins both parts as nsn×ssn and subtracts 10 px per bracket, since brackets are narrower
        ' than 27 px. "(-3)×(-3)" has 9 characters and 4 brackets, so the bar ends at 289 and the
        ' return is 279. Either part empty returns 0 and draws nothing.
        If nsn = "" Or ssn = "" Then Return 0
        Dim nssn As String = nsn & "×" & ssn
        Dim nssna As String = nssn.Replace("(", "")
        nssna = nssna.Replace(")", "")
        Dim kakkolength As Integer = (nssn.Length - nssna.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(nssn, fnbig, Brushes.Black, 38, 0)
        Dim sisusize As Integer
        If sisu > 1 Then
            sisusize = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * nssn.Length + 20 + 38 + 7 + sisusize, 6) '7は番号の関係
        Else
            sisusize = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * nssn.Length + 20 + 38 + 18 + 5 + 5 + sisusize - kakkolength, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 27 * nssn.Length + 10 + 18 + 10 + sisusize - kakkolength
        rutosoto2 = anotheritix
    End Function

    ''' <summary>
    ''' Same bracket correction as rutosoto2, but with 26 px per character and a fixed 147 px offset
    ''' for the four-factor radicand.
    ''' </summary>
    Function ruto4(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn1 As String, ByVal sn2 As String, ByVal sn3 As String, ByVal sn4 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Or sn4 = "" Then Return 0
        Dim nsn1 As String = sn1 & "×" & sn2 & "×" & sn3 & "×" & sn4
        Dim nsn1a As String = nsn1.Replace("(", "")
        nsn1a = nsn1a.Replace(")", "")
        Dim kakkolength = (nsn1.Length - nsn1a.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(nsn1, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 26 * nsn1.Length + 120 + 27 - kakkolength, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 26 * nsn1.Length + 120 + 5 + 27 - kakkolength
        ruto4 = anotheritix
    End Function
    ''' <summary>
    ''' Three factors under one radical with no bracket correction; the return is 38+27×len+60.
    ''' </summary>
    Function ruto3(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn1 As String, ByVal sn2 As String, ByVal sn3 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then Return 0
        Dim nsn1 As String = sn1 & "×" & sn2 & "×" & sn3
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(nsn1, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * nsn1.Length + 20 + 10 + 76, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 27 * nsn1.Length + 10 + 28 + 22
        ruto3 = anotheritix
    End Function
    ''' <summary>
    ''' Basic single radical: √ at 0, radicand at 38, bar from 38 to 27×len+58; the returned width
    ''' is 38+27×len+10.
    ''' </summary>
    Function ruto(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn As String) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        Me.ggb.DrawImage(mgaa, itix, itiy)

        Dim anotheritix As Integer = 38 + 27 * sn.Length + 10
        ruto = anotheritix
    End Function
    ''' <summary>
    ''' Draws (√sn) or, for fugoa −1, (-√sn) shifted 30 px, with sisu as a small exponent after ")"
    ''' when above 1. For "3" with sisu 2, ")" is at 97, the "2" at 120, and 130 is returned.
    ''' </summary>
    Function rutokakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal sn As String, ByVal sisu As Integer) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        Dim itiy2 As Integer
        Dim minusitix As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            minusitix = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            minusitix = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + minusitix, 0)
        g.DrawLine(rutopen, 58 + minusitix, 5, 27 * sn.Length + 73 + minusitix, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + minusitix, 0)
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + minusitix, 0)
            itiy2 = 38 + 27 * sn.Length + 65 + minusitix
        Else
            itiy2 = 38 + 27 * sn.Length + 45 + minusitix
        End If
        Me.ggb.DrawImage(mgaa, itix, itiy)
        rutokakko = itiy2
    End Function


    'ダミーの桁数　空白の場合は0
    Function rutobun(ByVal itix As Integer, ByVal itiy As Integer, ByVal usn As String, ByVal ssn As String) As Integer
        ' Width comes from the longer of usn and ssn, taken before the empty check; returns
        ' 38+27×len+15 and copies the 160 px tall mgbb into rutovas.
        Dim as1 As Integer
        Dim fnbu As String
        If usn.Length > ssn.Length Then
            fnbu = usn
        Else
            fnbu = ssn
        End If
        If ssn = "" And usn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        Me.gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic 'mgaaを広げて書き込み短くしたmgabは1.2倍し文字は1.2倍
        ' Stretching the 550×80 scratch into 550×160 doubles its height, so one √ sign grows to
        ' span numerator and denominator. A strip at its top is then blanked before the two bars
        ' are drawn.
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        ' The top bar at y 5 is the radical's overline and the bar at y 54 is the fraction line;
        ' both span the longer operand.
        gb.DrawLine(rutopen, 35, 5, 27 * fnbu.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * fnbu.Length + 20 + 35, 54)

        ' Centres the shorter operand under or over the longer one by half the length difference
        ' times 27 px.
        as1 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + as1, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + as1, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        Me.ggb.DrawImage(mgbb, itix, itiy)
        rutobun = 38 + 27 * fnbu.Length + 15

    End Function
    'ダミーの桁数　空白の場合は0
    Function rutobunkakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal usn As String, ByVal ssn As String, ByVal sisu As Integer) As Integer
        ' Bracketed single-radical fraction; kakko2 shifts everything 30 px right for the minus
        ' form and 2 px left otherwise, and the returned width includes the exponent when sisu >
        ' 1.
        Dim as1 As Integer
        Dim fnbu As String
        If usn.Length > ssn.Length Then
            fnbu = usn
        Else
            fnbu = ssn
        End If
        If ssn = "" And usn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        Dim kakko2 As Integer
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            kakko2 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            kakko2 = -2
        End If
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * fnbu.Length + 17 + 20 + kakko2, 0)
        Me.gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic 'mgaaを広げて書き込み短くしたmgabは1.2倍し文字は1.2倍
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        If fugoa = -1 Then
            ' The minus is drawn after stretching so it stays normal size, at mid-height beside
            ' the tall radical.
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 38 + 18 + kakko2, 0, 45, 20)
        gb.DrawLine(rutopen, 38 + 15 + kakko2, 5, 27 * fnbu.Length + 20 + 38 + 20 + kakko2, 5)
        gb.DrawLine(rutopen, 40 + 20 + kakko2, 54, 27 * fnbu.Length + 20 + 35 + 20 + kakko2, 54)

        as1 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 20 + kakko2, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 20 + as1 + kakko2, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 20 + as1 + kakko2, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 20 + kakko2, 50)
        End If

        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * fnbu.Length + 55 + kakko2, 0) 'ダミーの桁数は含まない　1加算無し
            rutobunkakko = 38 + 27 * fnbu.Length + 60 + kakko2 'ダミーの桁数は含まない
        Else
            rutobunkakko = 38 + 27 * fnbu.Length + 53 + kakko2
        End If
        ggb.DrawImage(mgbb, itix, itiy)
    End Function


    ''' <summary>
    ''' Clicking the rule card opens Form14.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form14.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form15.Show()
    End Sub
End Class
