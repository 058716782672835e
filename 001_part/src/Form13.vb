Imports System.Drawing.Drawing2D
Public Class Form13
    ''' <summary>
    ''' Final picture shown in PictureBox1 after each Button1 press. Button1 copies the staging
    ''' bitmap onto it in rows 80 px apart (y = 0, 80, 160, 240, 320).
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(450, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Staging bitmap. Each helper stamps its finished expression here at (itix, itiy). It is never
    ''' cleared as a whole, so stamps pile up. Each new stamp's opaque white block, 350 px wide (or
    ''' 160 tall for fractions), hides whatever lay under it.
    ''' </summary>
    Dim rutovas As Bitmap = New Bitmap(450, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' One-line scratch image. Every single-line helper fills it white, draws a root expression on
    ''' it, then copies it into the staging bitmap.
    ''' </summary>
    Dim mgaa As Bitmap = New Bitmap(350, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Two-line scratch image used by the fraction helpers (numerator at y≈0, denominator at y≈55).
    ''' </summary>
    Dim mgbb As Bitmap = New Bitmap(350, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    ''' <summary>
    ''' Thumbnail of Form11's problem image, filled once in Form13_Load.
    ''' </summary>
    Dim img13 As Bitmap = New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' Helpers advance a fixed 27 px for each character drawn in this font, and place the √ glyph
    ''' in the first 38 px.
    ''' </summary>
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As Pen = New Pen(Color.Black, 4)
    Dim fnt As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As Random = New Random()
    Dim fatai As Integer
    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Copies Form11's image first, so the copy can be disposed once it has been drawn.
        Dim mgumon11 As Bitmap = New Bitmap(Form11.PictureBox1.Image)
        g13.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' Drawn into a 300×60 area while the target is 214×57, so the parts past 214 px wide and
        ' 57 px high fall outside the thumbnail.
        g13.DrawImage(mgumon11, 0, 0, 300, 60)
        mgumon11.Dispose()
        PictureBox2.Image = img13
        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim monpattern As Integer
        monpattern = Form11.monpattern
        Dim fa1, fa2, ba1, kota1 As Integer
        fa1 = Form11.fa1
        fa2 = Form11.fa2
        ba1 = Form11.ba1
        kota1 = Form11.kota1
        Dim itix As Integer
        Dim f1 As String
        f1 = Form11.f1
        Dim f2 As String
        f2 = Form11.f2
        Dim b1 As String
        b1 = Form11.b1
        Dim aa1 As String
        ' Product of Form11's integer fields, not of the f1/b1 strings; with fa1=7 and ba1=5 it is
        ' "35".
        aa1 = (fa1 * ba1).ToString
        Dim ss As String
        Select Case monpattern
            Case 1
                '√7・√5=√7×5=√35
                Label1.Text = "="
                ' Row 0 shows √(f1×b1); sisu 0 means no exponent is drawn. Row 80 then shows √ of
                ' the product.
                rutosoto2(0, 0, f1, b1, 0)
                gg.DrawImage(rutovas, 0, 0)
                ruto(0, 0, aa1)
                gg.DrawImage(rutovas, 0, 80)
                Label5.Text = "ルートの中が素数どうしのかけ算とき，ルートの外に数は出せない。"
                jyouhou()
            Case 2
                '√a²
                Label1.Text = ""
                ' Case 2 draws the title and explanation straight onto the canvas; only the two
                ' formula lines go through the staging bitmap.
                gg.FillRectangle(Brushes.White, 0, 0, 400, 310)
                gg.DrawString(f1, fnt, Brushes.Black, 0, 0)

                ss = "aの平方根は，2乗するとaになる数で，"
                gg.DrawString(ss, fnt3, Brushes.Black, 0, 100)
                ss = "ルートは平方根を表しているから"
                gg.DrawString(ss, fnt3, Brushes.Black, 0, 140)
                ' For "a" with exponent 2, rutokakko returns 38+27+65=130, so "=a" starts just
                ' after the ")²".
                itix = rutokakko(0, 0, 1, "a", 2)
                ggb.DrawString("=a", fnbig, Brushes.Black, itix, 0)
                ' Scaling the whole 450×400 staging bitmap into 300×200 shrinks it to 2/3 width
                ' and 1/2 height, so the 80 px formula row lands 40 px tall.
                gg.DrawImage(rutovas, 50, 190, 300, 200)

                ' With the minus sign the width is 160. The new stamp spans 0–350, so it covers
                ' the earlier "=a" at 130 before the new one is drawn.
                itix = rutokakko(0, 0, -1, "a", 2)
                ggb.DrawString("=a", fnbig, Brushes.Black, itix, 0)
                gg.DrawImage(rutovas, 50, 240, 300, 200)
            Case 3
                '√(-a)²
                Label1.Text = ""
                gg.FillRectangle(Brushes.White, 0, 0, 400, 300)
                gg.DrawString(f1, fnt, Brushes.Black, 0, 0)
                ss = "aの平方根は，2乗するとaになる数で，"
                gg.DrawString(ss, fnt3, Brushes.Black, 0, 100)
                ss = "ルートは平方根を表しているから"
                gg.DrawString(ss, fnt3, Brushes.Black, 0, 140)
                itix = rutokakko(0, 0, 1, "a", 2)
                ggb.DrawString("=a", fnbig, Brushes.Black, itix, 0)
                gg.DrawImage(rutovas, 50, 180, 300, 200)

                itix = rutokakko(0, 0, -1, "a", 2)
                ggb.DrawString("=a", fnbig, Brushes.Black, itix, 0)
                gg.DrawImage(rutovas, 50, 230, 300, 200)
            Case 4
                '√a・√a=a
                Label1.Text = "="
                Label2.Text = "="
                Label3.Text = "="
                gg.FillRectangle(Brushes.White, 0, 0, 450, 350)
                ' Row 0 shows √(f1×f1). sisu 1 draws no small "2".
                rutosoto(0, 0, f1, f1, 1)
                gg.DrawImage(rutovas, 0, 0)
                ' This stamp replaces the 0–350 block just copied to row 0, so row 80 shows only
                ' the product of two separate roots.
                itix = ruto(0, 0, f1)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                ' The 50 px gap leaves room for the "×" drawn at itix. For f1="3", ruto returns
                ' 38+27+10=75, so the second root starts at 125.
                itix = ruto(itix + 50, 0, f1)
                gg.DrawImage(rutovas, 0, 80)
                ' Row 160 shows (√f1)². Its stamp again covers the first root and the "×", while
                ' the second root's stamp to its right is wiped out to white.
                rutokakko(0, 0, 1, f1, 2)
                gg.DrawImage(rutovas, 0, 160)

                gg.DrawString(f1, fnt, Brushes.Black, 0, 240)
                jyouhou()
            Case 5
                '√(-a)・√(-a)=a
                Label1.Text = "="
                Label2.Text = "="
                Label3.Text = "="
                Label4.Text = "="
                gg.FillRectangle(Brushes.White, 0, 0, 450, 400)
                ' Row 0 shows √((-a)×(-a)); the rows below repeat the Case 4 chain, so this case
                ' needs one extra "=" label and one extra row.
                ss = "(-" + f1 + ")"
                rutosoto(0, 0, ss, ss, 1)
                gg.DrawImage(rutovas, 0, 0)
                rutosoto(0, 0, f1, f1, 1)
                gg.DrawImage(rutovas, 0, 80)
                itix = ruto(0, 0, f1)
                ggb.DrawString("×", fnbig, Brushes.Black, itix, 0)
                itix = ruto(itix + 50, 0, f1)
                gg.DrawImage(rutovas, 0, 160)
                rutokakko(0, 0, 1, f1, 2)
                gg.DrawImage(rutovas, 0, 240)

                gg.DrawString(f1, fnt, Brushes.Black, 0, 320)
                jyouhou()
            Case 6
                Label1.Text = "="
                gg.FillRectangle(Brushes.White, 0, 0, 450, 160)
                ' "f1×" is written directly on the staging bitmap, not stamped, so this area must
                ' be whitened by hand or older glyphs would show through.
                ggb.FillRectangle(Brushes.White, 0, 0, 200, 60)
                ss = f1 + "×"
                ggb.DrawString(ss, fnt, Brushes.Black, 0, 0)
                ' For f1="2", ss="2×" and the root starts at 2*28+20=76.
                itix = ruto(ss.Length * 28 + 20, 0, b1)
                gg.DrawImage(rutovas, 0, 0)

                ggb.DrawString(f1, fnt, Brushes.Black, 0, 0)
                itix = 28 * f1.Length + 5
                ' For f1="2", the stamp starts at 33, to the left of where the earlier stamp
                ' began. Its opaque block therefore covers what was drawn there before.
                itix = ruto(itix, 0, b1)
                gg.DrawImage(rutovas, 0, 80)
            Case 7
                Label1.Text = "="
                ' Row 0 shows √(f1×b1×f2); row 80 shows √ of the integer product of the matching
                ' Form11 fields.
                ruto3(0, 0, f1, b1, f2)
                gg.DrawImage(rutovas, 0, 0)
                ruto(0, 0, (fa1 * ba1 * fa2).ToString)
                gg.DrawImage(rutovas, 0, 80)
                jyouhou()
        End Select
        ' Assigned even when monpattern matches no case, in which case the canvas is shown
        ' unchanged.
        PictureBox1.Image = canvas
    End Sub
    ''' <summary>
    ''' Builds a small blue card in PictureBox3 with the rule √a×√b=√ab. It borrows the staging
    ''' bitmap and whitens its top rows afterwards.
    ''' </summary>
    Sub jyouhou()
        Dim mgb3 As Bitmap = New Bitmap(200, 100)
        Dim gb3 As Graphics = Graphics.FromImage(mgb3)
        Label6.Text = "平方根の乗法"
        Label7.Text = "a>0,b>0のとき"
        ' Sized by PictureBox3, but drawing is clipped to the 200×100 card bitmap.
        gb3.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ggb.FillRectangle(Brushes.White, 0, 0, 150, 100)
        ' ruto returns 38+27+10=75 for one character, so "×" sits at x=75.
        Dim ittx1 As Integer = ruto(0, 0, "a")
        ggb.DrawString("×", fnbig, Brushes.Black, ittx1, 0)
        ' ruto returns its width from its own start (75 again), not the absolute end at 200. That
        ' is why the later positions add ittx1+ittx2: "=" at 230 and √ab at 270.
        Dim ittx2 As Integer = ruto(ittx1 + 50, 0, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, ittx1 + ittx2 + 80, 0)
        ruto(ittx1 + ittx2 + 120, 0, "ab")
        ' Scaling 450→150 divides x by 3. The √ab bar ends at 270+112=382 in the source, about
        ' 127+5=132 on the card.
        gb3.DrawImage(rutovas, 5, 5, 150, 220)
        ' These blue bands start just below and right of the scaled formula (x=135 just past the
        ' bar end) and hide the white remains of the stamps.
        gb3.FillRectangle(Brushes.Blue, 0, 40, PictureBox3.Width, 50)
        gb3.FillRectangle(Brushes.Blue, 135, 0, 140, 60)
        gb3.Dispose()
        If PictureBox3.Image IsNot Nothing Then PictureBox3.Image.Dispose()
        PictureBox3.Image = mgb3
        ' Leaves the top 100 rows opaque white, so this rule is not copied onto the canvas by a
        ' later Button1 press.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    Public Function countchar(ss As String, ssc As String) As Integer
        ' Counts by how much the string shrinks, so a multi-character ssc adds its full length per
        ' match: "ab" in "abab" gives 4.
        Dim ss2 As String = ss.Replace(ssc, "")
        countchar = ss.Length - ss2.Length
        Return countchar
    End Function
    ''' <summary>
    ''' Estimates the pixel width of a string from per-character widths. Operators (×, ÷, full-width
    ''' ＋) count 31; -, ( and ) count 18; half-width spaces 15; full-width spaces 40; every other
    ''' character 30; plus 7.
    ''' </summary>
    Public Function dotsu(sss As String) As Integer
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
        ' Example "2×(-3)": 1 operator, 3 symbols, 2 other characters, so 2*30+31+3*18+7=152.
        dotsu = mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
        Return dotsu
    End Function
    ''' <summary>
    ''' Draws √(sn)² or, when fugo is -1, √((-sn))², and returns the width used. An empty sn returns
    ''' 0 and draws nothing.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim itixw As Integer
        Dim sn2 As String
        Dim itix3
        If sn = "" Then
            rutonaka2 = 0
            Exit Function
        End If
        If fugo = -1 Then
            sn2 = "(-" + sn + ")"
            ' itix3 shifts the exponent and bar end: +14 for a bare number, -4 when parentheses
            ' widen the text.
            itix3 = -4
        Else
            sn2 = sn
            itix3 = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 38 - 8 + itix3, 6)
        g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + itix3, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ' For sn="3", fugo=1: 38+27+11+14=90. For fugo=-1, sn2="(-3)" has 4 characters:
        ' 38+108+11-4=153.
        itixw = 38 + 27 * sn2.Length + 11 + itix3
        rutonaka2 = itixw
    End Function
    ''' <summary>
    ''' Draws a fraction with a separate root on numerator and denominator, then a fraction bar at
    ''' y=53. Returns 0, without drawing, if either part is empty.
    ''' </summary>
    Public Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        If usn = "" Or ssn = "" Then
            rutobun2 = 0
            Exit Function
        End If
        Dim itiX1 As Integer
        Dim yoko As Integer
        Dim mojiten As String
        If usn.Length > ssn.Length Then
            mojiten = usn
        Else
            mojiten = ssn
        End If
        ' Centres the shorter line by half the length gap. For "12" over "3": 27/2=13.5, which
        ' VB's conversion to Integer rounds to the even value 14.
        yoko = (Math.Abs(usn.Length - ssn.Length) * 27 / 2)
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, yoko, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + yoko, 56)
            gb.DrawLine(rutopen, 38 + yoko, 60, 27 * ssn.Length + 20 + 38 + yoko, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, yoko, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + yoko, 1)
            gb.DrawLine(rutopen, 38 + yoko, 5, 27 * usn.Length + 20 + 38 + yoko, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * mojiten.Length + 20 + 38 + 10, 53)

        ggb.DrawImage(mgbb, itix, itiy)
        ' Width is measured from the longer line, e.g. 38+54+20=112 for a two-character numerator.
        itiX1 = 38 + 27 * mojiten.Length + 20
        rutobun2 = itiX1
    End Function
    ''' <summary>
    ''' Draws √(ssn×nsn), with a small "2" after ssn when sisu exceeds 1. Returns 0 for an empty
    ''' ssn.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If ssn = "" Then
            rutosoto = 0
            Exit Function
        End If

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        Dim ss As String
        Dim itix2 As Integer
        Dim itixw As Integer
        ' With sisu above 1, a small "2" is placed after ssn, and the "×nsn" part moves 22 px
        ' right, past it.
        If sisu > 1 Then
            itix2 = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            itix2 = 0
        End If
        If nsn = "" Then
            ss = ""
            ' An empty nsn draws only √ssn, and the -10 also cancels any exponent shift set above.
            itix2 = -10
        Else
            ss = "×" + nsn
        End If
        g.DrawString(ss, fnbig, Brushes.Black, 27 * ssn.Length + 38 + itix2, 0)
        ' The "×" counts as 27 px like a digit. For ssn="3", nsn="3", sisu=1: ss="×3", bar to
        ' 54+82+27=163.
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 82 + itix2 + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ' Same example: 38+54+34+27=153.
        itixw = 38 + 27 * ss.Length + 34 + itix2 + 27 * ssn.Length
        rutosoto = itixw
    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn) as one string, with an optional exponent 7 px further right. Returns 0 if
    ''' either part is empty.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim ss As String = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)

        Dim itix2 As Integer
        Dim itixw As Integer
        If sisu > 1 Then
            itix2 = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ss.Length + 20 + 38 + 7 + itix2, 6)
        Else
            itix2 = 0
        End If

        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 20 + 38 + 28 + itix2, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ' For "7×5" (3 characters): 38+81+38=157 with no exponent.
        itixw = 38 + 27 * ss.Length + 10 + 18 + 10 + itix2
        Return itixw
    End Function
    ''' <summary>
    ''' Draws √(sn1×sn2×sn3). Returns 0 if any part is empty.
    ''' </summary>
    Public Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then Return 0
        Dim ss As String = sn1 + "×" + sn2 + "×" + sn3
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ' For "2×3×5" (5 characters) the bar ends at 241 and the width is 38+135+60=233.
        Dim itixw As Integer = 38 + 27 * ss.Length + 10 + 28 + 22
        Return itixw
    End Function
    ''' <summary>
    ''' Plain √sn. The returned width (38+27·length+10) is what callers add to place the next
    ''' symbol.
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim itixw As Integer = 38 + 27 * sn.Length + 10
        Return itixw
    End Function
    ''' <summary>
    ''' Draws (√sn) or (-√sn), raised to sisu when sisu exceeds 1. The minus sign pushes everything
    ''' after it 30 px right.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        Dim itixw As Integer
        Dim itix2 As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            itix2 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            itix2 = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + itix2, 0)
        g.DrawLine(rutopen, 58 + itix2, 5, 27 * sn.Length + 73 + itix2, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + itix2, 0)
        If sisu > 1 Then
            ' sisu is an Integer passed as text, so its digits are drawn as the exponent.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + itix2, 0)
            ' For "a" with sisu 2: 38+27+65=130; with the minus sign, 160.
            itixw = 38 + 27 * sn.Length + 65 + itix2
        Else
            itixw = 38 + 27 * sn.Length + 45 + itix2
        End If

        ggb.DrawImage(mgaa, itix, itiy)
        Return itixw
    End Function
    ''' <summary>
    ''' √(usn/ssn) under one root. The √ is drawn at normal size, then stretched to double height by
    ''' scaling the one-line image into the two-line one. Returns 0 only when both parts are empty.
    ''' </summary>
    Public Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim mojiten As String
        Dim itiX1 As Integer
        Dim itiW As Integer
        If usn.Length > ssn.Length Then
            mojiten = usn
        Else
            mojiten = ssn
        End If
        If ssn = "" And usn = "" Then
            rutobun = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' The scaled copy fills all of the two-line image with white, so no separate clear is
        ' needed.
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * mojiten.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * mojiten.Length + 20 + 35, 54)

        ' Shifts the shorter line right by half the length gap, as in rutobun2.
        itiW = (Math.Abs(usn.Length - ssn.Length) * 27 / 2)

        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + itiW, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + itiW, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)

        End If

        ggb.DrawImage(mgbb, itix, itiy)
        ' For "12" over "3": 38+54+15=107.
        itiX1 = 38 + 27 * mojiten.Length + 15
        rutobun = itiX1
    End Function
    ''' <summary>
    ''' Like rutobun, but wrapped in parentheses with an optional minus sign and exponent. itix2 is
    ''' 30 with the minus sign and -2 without.
    ''' </summary>
    Public Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim mojiten As String
        Dim itiX1, itiW As Integer
        If usn.Length > ssn.Length Then
            mojiten = usn
        Else
            mojiten = ssn
        End If
        If ssn = "" And usn = "" Then
            rutobunkakko = 0
            Exit Function
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)

        Dim itix2 As Integer
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            itix2 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            itix2 = -2
        End If
        ' Position of the closing ")" in the one-line image; the same variable is later reused for
        ' the returned width.
        itiX1 = 38 + 27 * mojiten.Length + 17 + 20 + itix2
        g.DrawString(")", fnbig, Brushes.Black, itiX1, 0)

        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 350, 160)
        If fugoa = -1 Then
            ' Drawn after scaling, so the minus sign keeps normal size and sits near the vertical
            ' middle of the fraction.
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If

        gb.FillRectangle(Brushes.White, 38 + 18 + itix2, 0, 45, 20)
        gb.DrawLine(rutopen, 38 + 15 + itix2, 5, 27 * mojiten.Length + 20 + 38 + 20 + itix2, 5)
        gb.DrawLine(rutopen, 38 + 22 + itix2, 54, 27 * mojiten.Length + 20 + 35 + 20 + itix2, 54)

        itiW = (Math.Abs(usn.Length - ssn.Length) * 27 / 2)

        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 20 + 38 + itix2, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 20 + itiW + 38 + itix2, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 20 + itiW + 38 + itix2, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 20 + 38 + itix2, 50)

        End If
        If sisu > 1 Then
            ' The exponent goes onto the two-line image directly, so it stays unstretched at the
            ' top right.
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * mojiten.Length + 55 + itix2, 0)
            ' For a two-character longest line without the minus sign: 38+54+60-2=150.
            itiX1 = 38 + 27 * mojiten.Length + 60 + itix2
        Else
            itiX1 = 38 + 27 * mojiten.Length + 53 + itix2
        End If

        ggb.DrawImage(mgbb, itix, itiy)
        rutobunkakko = itiX1
    End Function

    ''' <summary>
    ''' PictureBox3 shows the rule card built by jyouhou; clicking it opens Form14.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form14.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form15.Show()
    End Sub
End Class
