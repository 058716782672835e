' Draws a worked square-root multiplication as a stack of images, with the problem's values read
' from fields of Form31. On load the form copies the problem picture from Form31 and draws the
' rule √a×√b=√ab into PictureBox3. Button1 builds up to four 80-pixel rows one at a time in the
' row buffer rutovas (through ggb), copies each finished row into canvas at y 0, 80, 160 or 240,
' then shows canvas. Every ruto… helper draws into the shared scratch bitmap mgaa (through g) or
' mgbb (through gb), stamps it onto rutovas at the given position and returns a width the caller
' uses to place the next item. Because the scratch bitmaps are shared, each helper must finish its
' stamp before the next helper call redraws them.
Imports System.Drawing.Imaging

Public Class Form33

    ''' <summary>
    ''' Final picture for Button1: four stacked rows of 80 pixels at y 0, 80, 160 and 240 fit in its
    ''' 400-pixel height.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Row buffer: each row is composed here in the top 80-pixel band, which is painted white
    ''' before the next row is built.
    ''' </summary>
    Dim rutovas As New Bitmap(490, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Scratch bitmap for one-line radicals; each helper paints it white, draws into it, then
    ''' copies it onto rutovas.
    ''' </summary>
    Dim mgaa As New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)   'マイナスの根号
    ''' <summary>
    ''' Scratch bitmap twice as tall, for radicals written over a fraction.
    ''' </summary>
    Dim mgbb As New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    ''' <summary>
    ''' Receives the problem image scaled to 300×60, so the part beyond 214×57 falls outside the
    ''' bitmap and is not kept.
    ''' </summary>
    Dim img13 As New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As New Pen(Color.Black, 4)
    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer

    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Works on a new Bitmap built from Form31's image, so disposing bmp1 leaves Form31's
        ' picture in place.
        Dim bmp1 As New Bitmap(Form31.PictureBox1.Image)
        g13.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g13.DrawImage(bmp1, 0, 0, 300, 60)
        bmp1.Dispose()

        PictureBox2.Image = img13

        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
        ' Runs after the labels are cleared; it also whitens the row buffer so Button1 starts from
        ' a blank band.
        jyouhou()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim fa1, fa2, ba1, ba2 As Integer

        'ここは問題用 
        fa1 = Form31.fa1
        ba1 = Form31.ba1
        fa2 = Form31.fa2
        ba2 = Form31.ba2
        Dim f1, f2, b1, b2 As String
        Dim naka1, naka2, yaku2 As Integer
        f1 = Form31.f1
        f2 = Form31.f2
        b1 = Form31.b1
        b2 = Form31.b2

        naka1 = Form31.naka1
        naka2 = Form31.naka2

        yaku2 = Form31.yaku 'f1f2b1b2の約数
        Label1.Text = "="

        '1段目

        Dim moji As String = f1 & "×" & f2 & "×"

        ' kerr is extra room after the prefix text. For f1="2", f2="3": moji="2×3×", itix =
        ' 4*27+52 = 160. With only f2="3": "3×", itix = 2*27+23 = 77.
        Dim kerr As Integer = 52
        If f1 = "" Then
            moji = f2 & "×"
            kerr = 23
        End If
        If f2 = "" Then
            moji = f1 & "×"
            kerr = 23
        End If
        ' This check must come after the two single-empty checks, because it overrides whichever
        ' of them ran and drops the "×".
        If f1 = "" And f2 = "" Then
            moji = ""
            kerr = 0
        End If

        Dim itix As Integer = moji.Length * 27 + kerr
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)

        Dim torui As Integer
        ' ruto returns 38+27*length+10, e.g. 75 for "5". The "×" goes right after the radical, and
        ' the √b2 radical goes 50 pixels further to leave room for that glyph.
        torui = ruto(itix, 0, b1)
        ggb.DrawString("×", fnbig, Brushes.Black, itix + torui, 0)

        Dim bunn As Integer = ruto(itix + torui + 50, 0, b2)

        gg.DrawImage(rutovas, 0, 0)
        '2段目
        Dim moji2 As String = (fa1 * fa2).ToString & "×"
        kerr = 25
        If fa1 * fa2 = 1 Then
            moji2 = ""
            kerr = 0
        End If
        itix = moji2.Length * 27 + kerr
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        ggb.DrawString(moji2, fnbig, Brushes.Black, 0, 0)

        ' The same product without the "×", used as the leading coefficient of row 3. itix2 is
        ' where a radical goes after it, e.g. "6" gives 1*27+8 = 35.
        Dim kong As String = (fa1 * fa2).ToString

        Dim kerr2 As Integer = 8
        If fa1 * fa2 = 1 Then
            kong = ""
            kerr2 = 0
        End If


        Dim itix2 As Integer = kong.Length * 27 + kerr2

        Dim kakuhoushik As Integer = 0
        If naka1 = 1 Then kakuhoushik = 1
        If naka2 = 1 Then kakuhoushik = 2
        If naka1 = 1 And naka2 = 1 Then kakuhoushik = 3
        If naka1 < ba1 And naka2 < ba2 And naka1 <> 1 And naka2 <> 1 Then kakuhoushik = 4

        Dim bunn2, bunn22 As Integer


        Select Case kakuhoushik
            Case 1  '①の時

                ' Row 2 is √yaku2 × √yaku2 followed directly by √naka2. The +5 widens the gap
                ' before the naka2 radical.
                torui = ruto(itix, 0, yaku2.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, itix + torui, 0)
                bunn2 = ruto(itix + torui + 50, 0, yaku2.ToString) + 5
                Dim bunn3 = ruto(itix + torui + bunn2 + 50, 0, naka2.ToString)

                gg.DrawImage(rutovas, 0, 80)
                '3段目
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)

                ' Row 3 prefix: nothing when both the coefficient product and yaku2 are 1,
                ' "yaku2×" when only the product is 1, otherwise "product×yaku2×". moji2's length
                ' stands in for the width of the product and its "×".
                If kong = "" Then
                    If yaku2 = 1 Then
                        moji = ""
                        itix = 0
                    Else
                        moji = yaku2.ToString & "×"
                        itix = yaku2.ToString.Length * 7 + 20
                        ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    moji = kong & "×" & yaku2.ToString & "×"
                    itix = moji2.Length * 27 + yaku2.ToString.Length * 7 + 50
                    ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                End If
                Dim bunn4 As Integer = ruto(itix + 50, 0, naka2.ToString)
                gg.DrawImage(rutovas, 0, 160)

                Label3.Text = "="
                ' Row 4 is the coefficient product times yaku2, then one radical of naka1*naka2.
                ' Example: product 1, yaku2=3, naka2=2 gives "3" at itix 35 followed by √2, since
                ' naka1 is 1 here.
                moji = (fa1 * fa2 * yaku2).ToString
                itix = moji.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)

                ruto(itix, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 240)

            Case 2         '②の時

                ' Row 2 for this case is √yaku2 √naka1 × √yaku2. The +8 spaces the two adjacent
                ' radicals.
                torui = ruto(itix, 0, yaku2.ToString) + 8
                bunn2 = ruto(itix + torui, 0, naka1.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, itix + torui + bunn2, 0)

                Dim bunn3 As Integer = ruto(itix + torui + bunn2 + 50, 0, yaku2.ToString)

                gg.DrawImage(rutovas, 0, 80)
                '3段目
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)

                If kong = "" Then
                    If yaku2 = 1 Then
                        moji = ""
                        itix = 0
                    Else
                        moji = yaku2.ToString & "×"
                        itix = yaku2.ToString.Length * 7 + 20
                        ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    moji = kong & "×" & yaku2.ToString & "×"
                    itix = moji2.Length * 27 + yaku2.ToString.Length * 7 + 50

                    ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                End If
                Dim bunn4 As Integer = ruto(itix + 50, 0, naka1.ToString)

                gg.DrawImage(rutovas, 0, 160)
                Label3.Text = "="

                moji = (fa1 * fa2 * yaku2).ToString
                itix = moji.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)

                ruto(itix, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 240)

            Case 3  '③の時
                ' With both inner values equal to 1, row 2 shows b1 as plain text after the
                ' coefficient prefix, with no radical.
                ggb.DrawString(b1, fnbig, Brushes.Black, itix, 0)

                gg.DrawImage(rutovas, 0, 80)
                '3段目
                If ba1 = fa1 * fa2 * yaku2 Then
                    GoTo matitudaga
                End If

                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString((fa1 * fa2 * yaku2).ToString, fnbig, Brushes.Black, 0, 0)


                gg.DrawImage(rutovas, 0, 160)
matitudaga:
            Case 4
                ' Row 2 is √yaku2 √naka1 × √yaku2 √naka2. Each width return shifts the next
                ' radical, and the +50 leaves room for the "×".
                torui = ruto(itix, 0, yaku2.ToString) + 8
                bunn2 = ruto(itix + torui, 0, naka1.ToString)
                ggb.DrawString("×", fnbig, Brushes.Black, itix + torui + bunn2, 0)

                bunn22 = ruto(itix + torui + bunn2 + 50, 0, yaku2.ToString) + 5
                Dim bunn3 As Integer = ruto(itix + torui + bunn2 + bunn22 + 50, 0, naka2.ToString)
                gg.DrawImage(rutovas, 0, 80)
                '3段目
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)

                If kong = "" Then
                    If yaku2 = 1 Then
                        moji = ""
                        itix = 0
                    Else
                        moji = yaku2.ToString & "×"
                        itix = yaku2.ToString.Length * 7 + 20
                        ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                    End If
                Else
                    moji = kong & "×" & yaku2.ToString & "×"
                    ' This branch adds 40 here, where cases 1 and 2 add 50, and then starts the
                    ' radicals at itix+60.
                    itix = moji2.Length * 27 + yaku2.ToString.Length * 7 + 40

                    ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)
                End If


                ' bunn5 includes 50 extra pixels, so the "×" lands just past √naka1 and √naka2
                ' starts 50 pixels after that.
                Dim bunn5 As Integer = ruto(itix + 60, 0, naka1.ToString) + 50
                ggb.DrawString("×", fnbig, Brushes.Black, itix + bunn5, 0)
                Dim bunn4 As Integer = ruto(itix + bunn5 + 50, 0, naka2.ToString)

                gg.DrawImage(rutovas, 0, 160)
                Label3.Text = "="

                moji = (fa1 * fa2 * yaku2).ToString
                itix = moji.Length * 27 + 8
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)
                ggb.DrawString(moji, fnbig, Brushes.Black, 0, 0)

                ruto(itix, 0, (naka1 * naka2).ToString)
                gg.DrawImage(rutovas, 0, 240)
            Case Else
                ' Row 2 after the coefficient prefix is one radical of ba1*ba2.
                ruto(itix, 0, (ba1 * ba2).ToString)
                gg.DrawImage(rutovas, 0, 80)

                Label2.Text = "="
                itix = moji2.Length * 27 + 5
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 80)

                ' Row 3 is drawn only when there is a coefficient to show: kong, then √(ba1*ba2)
                ' at itix2. Otherwise the band is left white.
                If kong = "" Then

                Else
                    ggb.DrawString(kong, fnbig, Brushes.Black, 0, 0)
                    ruto(itix2, 0, (ba1 * ba2).ToString)
                End If

                gg.DrawImage(rutovas, 0, 160)

        End Select


        PictureBox1.Image = canvas
    End Sub
    ''' <summary>
    ''' Draws the rule √a×√b=√ab once into rutovas, then copies the whole buffer shrunk into 150×220
    ''' inside a blue 200×100 picture. The three blue fills cover parts of that copy.
    ''' </summary>
    Sub jyouhou()
        Dim cvsp3 As New Bitmap(200, 100)
        Dim gp3 As Graphics = Graphics.FromImage(cvsp3)
        Label6.Text = "平方根の乗法"
        Label7.Text = "a>0,b>0のとき"

        ' Uses PictureBox3's size; any part beyond the 200×100 bitmap is not kept.
        gp3.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ggb.FillRectangle(Brushes.White, 0, 0, 150, 100)

        ' Positions: √a returns 75, the "×" sits at 75, √b starts at 125 and also returns 75, the
        ' "=" sits at 75+75+80 = 230, and √ab starts at 270.
        Dim torui As Integer = ruto(0, 0, "a")
        ggb.DrawString("×", fnbig, Brushes.Black, torui, 0)
        Dim bunn1 As Integer = ruto(torui + 50, 0, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, torui + bunn1 + 80, 0)

        ruto(torui + bunn1 + 120, 0, "ab")

        gp3.DrawImage(rutovas, 5, 5, 150, 220)
        gp3.FillRectangle(Brushes.Blue, 0, 40, PictureBox3.Width, 50)

        gp3.FillRectangle(Brushes.Blue, 135, 0, 140, 60)
        gp3.Dispose()
        PictureBox3.Image = cvsp3
        ' Whitens the row buffer again so the rule does not show through in Button1's first row.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)

    End Sub

    ''' <summary>
    ''' Counts occurrences by removing them and comparing lengths, e.g. "2×3×5" with "×" gives 5-3 =
    ''' 2. String.Replace throws on an empty search string, so ssc must not be empty.
    ''' </summary>
    Function countchar(ByVal ss As String, ssc As String) As Integer
        Dim c As String = ss.Replace(ssc, "")
        Return (ss.Length - c.Length)
    End Function


    ''' <summary>
    ''' Estimates a pixel width for a string: 30 per ordinary character, 31 per "×", "÷" or
    ''' full-width "＋", 18 per "-" or parenthesis, 15 per half-width space, 40 per full-width space,
    ''' plus 7. For "2×(3)": 2*30+31+2*18+7 = 134.
    ''' </summary>
    Function dotsu(ByVal sss As String) As Integer
        Dim kakeru As Integer = countchar(sss, "×")
        Dim waru As Integer = countchar(sss, "÷")
        Dim plus As Integer = countchar(sss, "＋")
        Dim enzan As Integer = kakeru + waru + plus
        Dim minus As Integer = countchar(sss, "-")
        Dim kakko1 As Integer = countchar(sss, "(")
        Dim kakko2 As Integer = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2

        Dim zenkaku As Integer = countchar(sss, "　")
        Dim hankaku As Integer = countchar(sss, " ")
        Dim mozisu As Integer = sss.Length - enzan - kigou - zenkaku - hankaku
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function

    ''' <summary>
    ''' Draws sn squared under a radical, with a negative value wrapped as "(-sn)". For sn="3" and a
    ''' positive sign it returns 38+27+11+14 = 90. With fugo=-1, sn2 is "(-3)" and shou is -4, so it
    ''' returns 38+108+11-4 = 153.
    ''' </summary>
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If
        Dim sn2 As String, shou As Object
        If fugo = -1 Then

            sn2 = "(-" & sn & ")"
            shou = -4
        Else
            sn2 = sn
            shou = 14
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 38 - 8 + shou, 6)
        g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + shou, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        Dim modoti As Object = 38 + 27 * sn2.Length + 11 + shou
        Return modoti
    End Function


    ''' <summary>
    ''' Draws a fraction of two radicals, with the shorter one shifted right by half the length
    ''' difference times 27. For "12" over "3", the shift is 13.5, which the Integer assignment
    ''' rounds to 14. Returns 0 if either part is empty, otherwise 38+27*(longer length)+20.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim modoti As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If

        Dim sa As Integer = Math.Abs((usn.Length - ssn.Length) * 27 / 2)
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)

            gb.DrawString("√", fnbig, Brushes.Black, sa, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + sa, 56)
            gb.DrawLine(rutopen, 38 + sa, 60, 27 * ssn.Length + 20 + 38 + sa, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, sa, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + sa, 1)
            gb.DrawLine(rutopen, 38 + sa, 5, 27 * usn.Length + 20 + 38 + sa, 5)

            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10, 53)

        ggb.DrawImage(mgbb, itix, itiy)

        modoti = 38 + 27 * nagatan.Length + 20

        Return modoti
    End Function

    'ルートその外
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim ss As String, pst As Integer
        If sisu > 1 Then
            pst = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            pst = 0
        End If
        If nsn = "" Then
            ss = ""
            ' An empty nsn sets pst to -10 even when the exponent was already drawn, which
            ' shortens the bar and the returned width.
            pst = -10
        Else
            ss = "×" & nsn
        End If

        g.DrawString(ss, fnbig, Brushes.Black, 27 * ssn.Length + 38 + pst, 0)
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 82 + pst + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        Dim modoti As Integer = 38 + 27 * ss.Length + 34 + pst + 27 * ssn.Length

        Return modoti

    End Function
    ''' <summary>
    ''' One radical over "nsn×ssn". An exponent adds 7 pixels via lng to both the bar and the
    ''' return. Returns 0 unless both parts are given.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim ss As String = nsn & "×" & ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)

        Dim lng As Integer
        If sisu > 1 Then
            lng = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ss.Length + 20 + 38 + 7 + lng, 6)
        Else
            lng = 0

        End If

        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 20 + 38 + 18 + 10 + lng, 5)

        ggb.DrawImage(mgaa, itix, itiy)

        Dim modoti As Integer = 38 + 27 * ss.Length + 10 + 18 + 10 + lng
        Return modoti
    End Function

    ''' <summary>
    ''' One radical over three factors joined by "×". Returns 0 if any factor is empty, otherwise
    ''' 38+27*length+60.
    ''' </summary>
    Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then
            Return 0
        End If
        Dim ss As String = sn1 & "×" & sn2 & "×" & sn3
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim modoti As Integer = 38 + 27 * ss.Length + 10 + 18 + 10 + 22
        Return modoti
    End Function

    ''' <summary>
    ''' Basic radical: the sign at x 0, text at x 38, and the bar from 38 to 27*length+58. For "12"
    ''' the return is 38+54+10 = 102, which callers use to place the next item.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        Dim modoti As Integer = 38 + 27 * sn.Length + 10

        Return modoti
    End Function

    ''' <summary>
    ''' Parenthesized radical, "(-√" when fugoa is -1, which shifts everything 30 pixels. A sisu
    ''' above 1 is drawn as a superscript after ")" and adds 20 to the width. For sn="2", fugoa=-1
    ''' and sisu=3 the return is 38+27+65+30 = 160.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        Dim mins As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            mins = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            mins = 0

        End If

        g.DrawString(sn, fnbig, Brushes.Black, 53 + mins, 0)

        g.DrawLine(rutopen, 58 + mins, 5, 27 * sn.Length + 73 + mins, 5)

        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + mins, 0)

        Dim rutow As Integer
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + mins, 0)
            rutow = 38 + 27 * sn.Length + 65 + mins
        Else
            rutow = 38 + 27 * sn.Length + 45 + mins
        End If

        ggb.DrawImage(mgaa, itix, itiy)

        Return rutow
    End Function

    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim modoti As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Stretches the one-line √ to the full 350×160. That overwrites all of mgbb, so no
        ' separate clear is needed, and it gives a radical sign two rows tall.
        gb.DrawImage(mgaa, 0, 0, 350, 160)

        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        ' Draws the bar over the radical at y 5 and the fraction bar at y 54, both sized to the
        ' longer of the two parts.
        gb.DrawLine(rutopen, 35, 5, 27 * nagatan.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * nagatan.Length + 20 + 35, 54)

        Dim sa As Integer = Math.Abs((usn.Length - ssn.Length) * 27 / 2)

        ' The shorter part is shifted right by sa so the two parts are centered over each other.
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + sa, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + sa, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If

        ggb.DrawImage(mgbb, itix, itiy)

        modoti = 38 + 27 * nagatan.Length + 15

        Return modoti
    End Function

    ''' <summary>
    ''' Parenthesized radical over a fraction, with an optional minus and exponent. mgb is 30 with a
    ''' minus and -2 without, and it shifts every later x. The minus is drawn into mgbb after
    ''' stretching, so it keeps its normal size, while "(  √" leaves room for it.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim modoti, sa As Integer
        Dim mgb As Integer
        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If

        If ssn = "" And usn = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            mgb = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            mgb = -2
        End If
        sa = 38 + 27 * nagatan.Length + 17 + 20 + mgb

        g.DrawString(")", fnbig, Brushes.Black, sa, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)

        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If

        ' Fills white over a 45×20 patch at the start of the bar area, then draws the bars.
        gb.FillRectangle(Brushes.White, 56 + mgb, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + mgb, 5, 27 * nagatan.Length + 78 + mgb, 5)
        gb.DrawLine(rutopen, 60 + mgb, 54, 27 * nagatan.Length + 75 + mgb, 54)

        Dim sa2 As Integer = Math.Abs((usn.Length - ssn.Length) * 27 / 2)

        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + mgb, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + sa2 + mgb, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + sa2 + mgb, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + mgb, 50)
        End If

        ' The exponent adds 7 to the returned width, e.g. nagatan length 2 with no minus gives
        ' 38+54+60-2 = 150 instead of 143.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * nagatan.Length + 55 + mgb, 0)
            modoti = 38 + 27 * nagatan.Length + 60 + mgb
        Else
            modoti = 38 + 27 * nagatan.Length + 53 + mgb
        End If

        ggb.DrawImage(mgbb, itix, itiy)

        Return modoti
    End Function

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ' Opens Form14 when the rule picture is clicked.
        Form14.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form15.Show()
    End Sub
End Class
