Public Class Form17
    ''' <summary>
    ''' rutovas is the canvas for one row of math. Each row in Button1_Click clears its top 160
    ''' pixels, draws text and formula pieces onto it through ggb, and then scales it into the
    ''' result bitmap. The rest of this new bitmap is never painted, so it stays transparent.
    ''' </summary>
    Dim rutovas As New Bitmap(1000, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' mgaa is a one-row scratch bitmap drawn through g. ruto and its variants compose a piece here
    ''' and then copy it onto rutovas. The fraction helpers use it for glyphs that they stretch to
    ''' double height. Any helper may overwrite it, so each one copies its result out before
    ''' returning.
    ''' </summary>
    Dim mgaa As New Bitmap(1000, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' mgbb is the two-row scratch bitmap for fractions, drawn through gb. The top line is drawn
    ''' near y 0 and the bottom line near y 55, with a bar between them at about y 53–60.
    ''' </summary>
    Dim mgbb As New Bitmap(1000, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)

    ''' <summary>
    ''' fnbig is the body font. Every width calculation below treats one of its characters as 27
    ''' pixels wide, whatever the glyph.
    ''' </summary>
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    ''' <summary>
    ''' fnsisu is the smaller font used for exponents.
    ''' </summary>
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As New Font("ＭＳ Ｐゴシック", 18)

    ''' <summary>
    ''' This 4-pixel pen draws every radical overline and fraction bar.
    ''' </summary>
    Dim rutopen As New Pen(Color.Black, 4)
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Each row of rutovas (1000x400) is shrunk to 350x200, half height, and stacked here at y
        ' 0, 40, 100, 160, 220, 270, 320, 380 and 440. Only its white top half (80 px) is opaque.
        ' The next row, placed 40–60 px lower, covers the blank bottom of the previous one.
        Dim btmp As New Bitmap(450, 500)
        Dim gbtmp As Graphics = Graphics.FromImage(btmp)

        gbtmp.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)

        ' Each block follows the same order: clear, draw, then copy into btmp. Skipping the clear
        ' would leave the previous row's formula under the new one.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("a＞0，b＞0とすると", fnbig, Brushes.Black, 0, 0)
        gbtmp.DrawImage(rutovas, 0, 0, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ' Widths returned by the helpers are measured from their own x, so the caller adds them
        ' up. For example, ruto(0,25,"a") returns 75, so shita1 is 85. shita2 is ruto(145,25,"b")
        ' = 75, which puts "=" at 220, rutobun2 at 280 and "だから" at 85+75+85+130 = 375.
        Dim shita1 As Integer = ruto(0, 25, "a") + 10
        ' Single-row items are drawn at y 25 so they line up with the bar of two-row fractions
        ' drawn at y 0.
        ggb.DrawString("÷", fnbig, Brushes.Black, shita1, 25)
        Dim shita2 As Integer = ruto(shita1 + 60, 25, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, shita1 + shita2 + 60, 25)
        Dim tobun As Integer = rutobun2(shita1 + shita2 + 120, 0, "a", "b")
        ggb.DrawString("だから", fnbig, Brushes.Black, shita1 + shita2 + tobun + 130, 25)
        gbtmp.DrawImage(rutovas, 0, 40, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ' rutobun2kakko returns 165 for single letters. That value, ima, becomes the common x for
        ' every following "=" sign.
        Dim ima As Integer = rutobun2kakko(0, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, ima, 25)
        ' rutobun2 is placed at 215 and returns 85, so "×" sits at 165+85+60 = 310 and the second
        ' fraction at 370.
        Dim jyuno As Integer = rutobun2(ima + 50, 0, "a", "b")
        ggb.DrawString("×", fnbig, Brushes.Black, ima + jyuno + 60, 25)
        Dim barasu As Integer = rutobun2(ima + jyuno + 120, 0, "a", "b")
        gbtmp.DrawImage(rutovas, 0, 100, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("=", fnbig, Brushes.Black, ima, 25)
        ' The existing trace gives 246 for this call, which sits at x 195.
        Dim kakko As Integer = rutobun22(ima + 30, 0, "a", "b", "a", "b")
        gbtmp.DrawImage(rutovas, 0, 160, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("=", fnbig, Brushes.Black, ima, 25)
        rutobun2jijyo(ima + 30, 0, "a", "b")
        gbtmp.DrawImage(rutovas, 0, 220, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("=", fnbig, Brushes.Black, ima, 25)
        ' bun starts at 215 and returns 38+27+15 = 80 for single letters.
        tobun = bun(ima + 30 + 20, 0, "a", "b")
        gbtmp.DrawImage(rutovas, 0, 270, 350, 200)


        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("したがって，", fnbig, Brushes.Black, 0, 25)
        ' The fraction is at a fixed x of 266, after the leading text. It returns 85, so "は，"
        ' lands at 361, bun at the fixed x 476, and the trailing text at 85+456+20 = 561.
        shita1 = rutobun2(266, 0, "a", "b")
        ggb.DrawString("は，", fnbig, Brushes.Black, shita1 + 266 + 10, 25)
        kakko = bun(476, 0, "a", "b")
        ggb.DrawString("の正の方の平方根", fnbig, Brushes.Black, shita1 + 456 + 20, 25)
        gbtmp.DrawImage(rutovas, 0, 320, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("一方，", fnbig, Brushes.Black, 0, 25)
        ' rutobun returns 80, putting "も，" at 262, bun at 80+228+40 = 348 and the trailing text at
        ' 424.
        shita1 = rutobun(152, 0, "a", "b")
        ggb.DrawString("も，", fnbig, Brushes.Black, shita1 + 152 + 30, 25)
        kakko = bun(shita1 + 228 + 40, 0, "a", "b")
        ggb.DrawString("の正の方の平方根", fnbig, Brushes.Black, shita1 + 304 + 40, 25)
        gbtmp.DrawImage(rutovas, 0, 380, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ggb.DrawString("よって，", fnbig, Brushes.Black, 0, 25)
        ' The 190 is added twice: once as the draw position and once into shita1. With "a", shita1
        ' becomes 75+10+190 = 275, so "÷" is at 275, the second root at 335, "=" at 410 and
        ' rutobun at 470.
        shita1 = ruto(190, 25, "a") + 10 + 190
        ggb.DrawString("÷", fnbig, Brushes.Black, shita1, 25)
        shita2 = ruto(shita1 + 60, 25, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, shita1 + shita2 + 60, 25)
        tobun = rutobun(shita1 + shita2 + 120, 0, "a", "b")
        gbtmp.DrawImage(rutovas, 0, 440, 350, 200)
        ' The Graphics is released before the bitmap is handed over. The old image is disposed
        ' before being replaced, and btmp is then owned by the PictureBox.
        gbtmp.Dispose()
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = btmp

    End Sub
    ''' <summary>
    ''' Draws usn over ssn as a plain fraction into mgbb, copies it onto rutovas at (itix,itiy), and
    ''' returns the width from itix.
    ''' </summary>
    Function bun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim nagasa As Integer
        Dim kokousa As Integer

        Dim nagatan As String
        ' The longer string sets the bar length. When the lengths are equal, ssn is chosen.
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If

        ' Returns 0 only when both strings are empty. If just one is empty, the fraction is still
        ' drawn with a blank line.
        If ssn = "" And usn = "" Then Return 0

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' The bar spans 27 px per character of the longer string plus 35. For one character that
        ' is x 0 to 62.
        gb.DrawLine(rutopen, 0, 54, 27 * nagatan.Length + 35, 54)

        ' This shifts the shorter line right by half the length difference, to center it.
        ' Assigning the Double to an Integer rounds to even: a difference of 1 gives 13.5 → 14,
        ' and a difference of 3 gives 40.5 → 40.
        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2


        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 10, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 10 + kokousa, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 10 + kokousa, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 10, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)

        ' For "a" over "b" this is 38+27+15 = 80.
        nagasa = 38 + 27 * nagatan.Length + 15

        Return nagasa

    End Function
    ''' <summary>
    ''' Draws usn over ssn under one tall radical sign, on mgbb, then copies it to rutovas.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim nagasa As Integer
        Dim kokousa As Integer

        Dim nagatan As String
        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        ' mgbb is cleared before the empty check, so a call with two empty strings still wipes the
        ' scratch bitmap.
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        If ssn = "" And usn = "" Then Return 0


        g.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' The "√" is drawn one row high on mgaa. The copy below stretches it from 80 to 160 pixels
        ' tall, so it spans both lines of the fraction. Bicubic mode smooths the enlarged glyph.
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 1000, 160)

        ' This blanks a 45x20 patch beside the stretched sign's top before the overline is drawn
        ' at y 5.
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)

        ' The overline runs from 35 to 27n+58, and the fraction bar from 40 to 27n+55, where n is
        ' the longer length.
        gb.DrawLine(rutopen, 35, 5, 27 * nagatan.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * nagatan.Length + 20 + 35, 54)

        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2


        ' Both lines start at x 38 to clear the radical. The shorter one is shifted by kokousa.
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kokousa, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + kokousa, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)

        nagasa = 38 + 27 * nagatan.Length + 15

        Return nagasa

    End Function

    ''' <summary>
    ''' Draws (√usn)² over (√ssn)², each with its own overline and a fnsisu "2" exponent, then a bar
    ''' at y 53.
    ''' </summary>
    Function rutobun2jijyo(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim nagasa As Integer

        ' Unlike bun, either string being empty returns 0.
        If usn = "" Or ssn = "" Then
            Return 0
        End If


        Dim kokousa As Integer

        Dim nagatan As String

        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If


        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        If usn.Length > ssn.Length Then

            ' The longer numerator stays at x 0: "(√" at 0, the radicand plus " )" at 58, the
            ' overline from 58 to 27n+78, and the exponent at 27n+98. The denominator gets the
            ' same layout shifted right by kokousa and drawn about 55 px lower.
            gb.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn + " )", fnbig, Brushes.Black, 58, 1)

            gb.DrawLine(rutopen, 58, 5, 27 * usn.Length + 40 + 38, 5)
            gb.DrawString("2", fnsisu, Brushes.Black, 27 * usn.Length + 60 + 38, 1)

            gb.DrawString("(√", fnbig, Brushes.Black, kokousa, 55)
            gb.DrawString(ssn + " )", fnbig, Brushes.Black, 38 + kokousa + 20, 56)
            gb.DrawLine(rutopen, 38 + kokousa, 60, 27 * ssn.Length + 20 + 38 + kokousa, 60)
            gb.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 60 + 38 + kokousa, 56)
        Else
            gb.DrawString("(√", fnbig, Brushes.Black, kokousa, 0)
            gb.DrawString(usn + " )", fnbig, Brushes.Black, 38 + kokousa + 20, 1)

            gb.DrawLine(rutopen, 38 + kokousa + 20, 5, 27 * usn.Length + 40 + 38 + kokousa, 5)
            gb.DrawString("2", fnsisu, Brushes.Black, 27 * usn.Length + 60 + 38 + kokousa, 1)

            gb.DrawString("(√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn + " )", fnbig, Brushes.Black, 58, 56)
            gb.DrawLine(rutopen, 58, 60, 27 * ssn.Length + 40 + 38, 60)
            gb.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 60 + 38, 56)

        End If
        ' The bar reaches 27n+113, which is 140 for single letters.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10 + 40, 53)


        ggb.DrawImage(mgbb, itix, itiy)

        ' For single letters this returns 85, measured without the exponent.
        nagasa = 38 + 27 * nagatan.Length + 20


        Return nagasa

    End Function
    ''' <summary>
    ''' Draws √usn×√usn2 over √ssn×√ssn2. Each radicand gets its own overline.
    ''' </summary>
    Function rutobun22(itix As Integer, itiy As Integer, usn As String, ssn As String, usn2 As String, ssn2 As String) As Integer

        Dim nagatan As String
        Dim nagasa As Integer


        Dim kokousa As Integer

        If usn = "" Or ssn = "" Then
            Return 0
        End If

        ' Only the length of nagatan is used, as the longer combined length of the two lines. On a
        ' tie, the denominator pair is taken.
        If usn.Length + usn2.Length > ssn.Length + ssn2.Length Then
            nagatan = usn + usn2
        Else
            nagatan = ssn + ssn2
        End If


        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)

        ' The centering shift comes from the combined lengths. In the Button1_Click call both
        ' sides have length 2, so kokousa is 0.
        kokousa = Math.Abs(usn.Length + usn2.Length - ssn.Length - ssn2.Length) * 27 / 2

        g.FillRectangle(Brushes.White, 0, 0, 550, 160)
        ' The branch compares only usn with ssn, while kokousa is based on the combined lengths.
        If usn.Length > ssn.Length Then


            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)

            ' "×√" starts at 27n+43 after the first radicand. The second radicand sits at 27n+134,
            ' with its overline running to 27(n+n2)+152.
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 38 + 5, 1)
            gb.DrawString(usn2, fnbig, Brushes.Black, 27 * usn.Length + 114 + 20, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 114 + 20, 5, 27 * usn2.Length + 27 * usn.Length + 152, 5)

            gb.DrawString("√", fnbig, Brushes.Black, kokousa, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kokousa, 56)
            gb.DrawLine(rutopen, 38 + kokousa, 60, 27 * ssn.Length + 20 + 38 + kokousa, 60)

            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 5 + 38 + kokousa, 55)
            gb.DrawString(ssn2, fnbig, Brushes.Black, 27 * ssn.Length + 114 + 20 + kokousa, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 114 + 20 + kokousa, 60, 27 * ssn2.Length + 27 * ssn.Length + 152 + kokousa, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, kokousa, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + kokousa, 1)
            gb.DrawLine(rutopen, 38 + kokousa, 5, 27 * usn.Length + 20 + 38 + kokousa, 5)

            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 38 + kokousa + 5, 0)
            gb.DrawString(usn2, fnbig, Brushes.Black, 27 * usn.Length + 114 + 20 + kokousa, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 114 + kokousa + 20, 5, 27 * usn2.Length + 27 * usn.Length + 152 + kokousa, 5)

            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)

            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 38 + 5, 55)
            gb.DrawString(ssn2, fnbig, Brushes.Black, 27 * ssn.Length + 114 + 20, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 114 + 20, 60, 27 * ssn2.Length + 27 * ssn.Length + 152, 60)
        End If
        ' The bar runs from 5 to 27 times the longer combined length plus 174.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 114 + 20, 53)

        ggb.DrawImage(mgbb, itix, itiy)

        ' Example with "a", "b", "a", "b": nagatan is "bb", giving 38 + 54 + 20 + 114 + 20 =
        ' 246.
        nagasa = 38 + 27 * nagatan.Length + 20 + 114 + 20


        Return nagasa

    End Function
    ''' <summary>
    ''' Draws (√usn/√ssn)², a rutobun2-style fraction between stretched parentheses, with an
    ''' exponent 2.
    ''' </summary>
    Function rutobun2kakko(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim nagasa As Integer
        Dim kokousa As Integer

        Dim nagatan As String

        Dim kakko As Integer

        ' kakko shifts every piece 25 px right to leave room for the opening parenthesis.
        kakko = 25

        If usn = "" Or ssn = "" Then
            Return 0
        End If

        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If


        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        ' Here nagasa is first the x of the closing parenthesis: 27n+88, which is 115 for single
        ' letters. It is reassigned as the width at the end.
        nagasa = nagatan.Length * 27 + 38 + 50

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        g.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' The parentheses are drawn one row high on mgaa and stretched to 160 px when copied into
        ' mgbb, so they enclose both lines.
        g.DrawString("(", fnbig, Brushes.Black, 0, 0)
        g.DrawString(")", fnbig, Brushes.Black, nagasa, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 1000, 160)


        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, kakko, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + kakko, 1)
            gb.DrawLine(rutopen, 38 + kakko, 5, 27 * usn.Length + 20 + 38 + kakko, 5)

            gb.DrawString("√", fnbig, Brushes.Black, kokousa + kakko, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kokousa + kakko, 56)
            gb.DrawLine(rutopen, 38 + kokousa + kakko, 60, 27 * ssn.Length + 20 + 38 + kokousa + kakko, 60)

        Else
            gb.DrawString("√", fnbig, Brushes.Black, kokousa + kakko, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + kokousa + kakko, 1)
            gb.DrawLine(rutopen, 38 + kokousa + kakko, 5, 27 * usn.Length + 20 + 38 + kokousa + kakko, 5)

            gb.DrawString("√", fnbig, Brushes.Black, kakko, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kakko, 56)
            gb.DrawLine(rutopen, 38 + kakko, 60, 27 * ssn.Length + 20 + 38 + kakko, 60)

        End If
        ' The exponent sits 25 px past the closing parenthesis, at x 140 for single letters.
        gb.DrawString("2", fnsisu, Brushes.Black, nagasa + 25, 0)

        gb.DrawLine(rutopen, 5 + kakko, 53, 27 * nagatan.Length + 20 + 38 + 10 + kakko, 53)

        ggb.DrawImage(mgbb, itix, itiy)
        ' For single letters this is 38+27+50+25+25 = 165, the value Button1_Click stores in ima.
        nagasa = 38 + 27 * nagatan.Length + 50 + kakko + 25


        Return nagasa

    End Function
    ''' <summary>
    ''' Draws √usn over √ssn, each radicand with its own overline, and returns the width.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer

        Dim nagasa As Integer
        Dim kokousa As Integer

        Dim nagatan As String
        ' Either string being empty returns 0 before mgbb is touched.
        If usn = "" Or ssn = "" Then
            Return 0
        End If

        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If


        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)


        ' The longer radical starts at x 0. The shorter one is shifted right by kokousa so the two
        ' are centered.
        If usn.Length > ssn.Length Then

            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)

            gb.DrawString("√", fnbig, Brushes.Black, kokousa, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + kokousa, 56)
            gb.DrawLine(rutopen, 38 + kokousa, 60, 27 * ssn.Length + 20 + 38 + kokousa, 60)

        Else
            gb.DrawString("√", fnbig, Brushes.Black, kokousa, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + kokousa, 1)
            gb.DrawLine(rutopen, 38 + kokousa, 5, 27 * usn.Length + 20 + 38 + kokousa, 5)

            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        ' The bar spans from 5 to 27n+68, which is 95 for single letters.
        gb.DrawLine(rutopen, 5, 53, 27 * nagatan.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)

        ' For single letters this is 38+27+20 = 85.
        nagasa = 38 + 27 * nagatan.Length + 20

        Return nagasa

    End Function
    ''' <summary>
    ''' Draws √(usn/ssn) between stretched parentheses. It adds a minus sign when fugoa is -1, and
    ''' an exponent when sisu is greater than 1.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer

        Dim nagasa As Integer
        Dim kokousa As Integer

        Dim nagatan As String

        Dim kakko As Integer

        If usn.Length > ssn.Length Then
            nagatan = usn
        Else
            nagatan = ssn
        End If
        If ssn = "" And usn = "" Then Return 0


        g.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' With a sign, "(  √" is drawn with padding, and the area from 87 to 167 is blanked. kakko
        ' is 30, so every later piece shifts 32 px further right than in the unsigned case, where
        ' kakko is -2.
        If fugoa = -1 Then
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            g.FillRectangle(Brushes.White, 87, 0, 80, 160)
            kakko = 30

        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            g.FillRectangle(Brushes.White, 55, 0, 30, 160)
            kakko = -2

        End If
        ' This is the closing parenthesis x: 27n+75+kakko. For one character with fugoa -1, that
        ' is 132.
        nagasa = 38 + 27 * nagatan.Length + 17 + 20 + kakko
        g.DrawString(")", fnbig, Brushes.Black, nagasa, 0)

        gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 1000, 160)

        If fugoa = -1 Then
            ' The minus sign is drawn straight onto mgbb after the stretched copy, so it keeps
            ' normal height and sits at the level of the bar.
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.DrawLine(rutopen, 53 + kakko, 5, 27 * nagatan.Length + 78 + kakko, 5)
        gb.DrawLine(rutopen, 60 + kakko, 54, 27 * nagatan.Length + 75 + kakko, 54)

        kokousa = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + kakko, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + kokousa + kakko, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + kokousa + kakko, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + kakko, 50)
        End If

        ' The exponent prints sisu's own digits. The width is 27n+98+kakko with an exponent and
        ' 27n+91+kakko without.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * nagatan.Length + 55 + kakko, 0)
            nagasa = 38 + 27 * nagatan.Length + 60 + kakko
        Else
            nagasa = 38 + 27 * nagatan.Length + 53 + kakko
        End If

        ggb.DrawImage(mgbb, itix, itiy)

        Return nagasa

    End Function
    ''' <summary>
    ''' Builds the title row for PictureBox2: the two roots divided, then equal to rutobun2, then to
    ''' rutobun, followed by a caption.
    ''' </summary>
    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim btmp As New Bitmap(450, 500)
        ' This local gb hides the form's gb field inside this method, so the copy below goes onto
        ' btmp. The helpers called here still draw on mgbb.
        Dim gb As Graphics = Graphics.FromImage(btmp)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)

        ' As in Button1_Click, shita1 is 85 and shita2 is 75. rutobun2 then lands at 280, the
        ' second "=" at 400, rutobun at 460 and the caption at 560.
        Dim shita1 As Integer = ruto(0, 25, "a") + 10
        ggb.DrawString("÷", fnbig, Brushes.Black, shita1, 25)
        Dim shita2 As Integer = ruto(shita1 + 60, 25, "b")
        ggb.DrawString("=", fnbig, Brushes.Black, shita1 + shita2 + 60, 25)
        Dim tobun As Integer = rutobun2(shita1 + shita2 + 120, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, shita1 + shita2 + 240, 25)
        Dim barasu As Integer = rutobun(shita1 + shita2 + 300, 0, "a", "b")
        ggb.DrawString("の証明", fnbig, Brushes.Black, shita1 + shita2 + 400, 25)

        ' This scales the row to 400x300, a factor of 0.4 horizontally and 0.75 vertically.
        gb.DrawImage(rutovas, 0, 0, 400, 300)
        PictureBox2.Image = btmp
    End Sub


    ''' <summary>
    ''' Draws √sn on one row in mgaa, copies it to rutovas, and returns the width.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If
        Dim nagasa As Integer

        ' The whole of mgaa is cleared, so nothing from an earlier helper remains in it.
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        ' The overline runs from 38 to 27n+58 along the top of the radicand.
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        ' For one character this is 38+27+10 = 75.
        nagasa = 38 + 27 * sn.Length + 10

        Return nagasa

    End Function

    ''' <summary>
    ''' Draws (√sn1×√sn2) on one row, with a "2" exponent when sisu is at least 2. Only the digit 2
    ''' is ever printed.
    ''' </summary>
    Function rutokakko3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sisu As Integer) As Integer

        Dim nagasa As Integer

        If sn1 = "" Or sn2 = "" Then
            Return 0
        End If

        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn1, fnbig, Brushes.Black, 53, 0)
        g.DrawLine(rutopen, 58, 5, 27 * sn1.Length + 73, 5)

        ' nagasa becomes the x of "×√", 27n1+60. After the next step it is the base for the second
        ' radicand's overline.
        nagasa = 27 * sn1.Length + 60
        g.DrawString("×√", fnbig, Brushes.Black, nagasa, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, nagasa + 90, 0)

        nagasa = nagasa + 72
        ' For sn1 "a" and sn2 "b", okuri is 27+87+72 = 186. The second overline then runs from 103
        ' to 224, and ")" is at 221.
        Dim okuri = 27 * sn2.Length + nagasa
        g.DrawLine(rutopen, nagasa + 16, 5, okuri + 38, 5)
        g.DrawString(")", fnbig, Brushes.Black, okuri + 35, 0)
        ' The width is okuri+65 without an exponent (251 in that example) and okuri+85 with one
        ' (271).
        If sisu < 2 Then
            okuri = okuri + 65
        Else
            g.DrawString("2", fnsisu, Brushes.Black, okuri + 60, 0)
            okuri = okuri + 85
        End If
        ggb.DrawImage(mgaa, itix, itiy)

        Return okuri

    End Function
    ''' <summary>
    ''' Draws (√sn), or (-√sn) when fugoa is -1, with sisu printed as an exponent when it is greater
    ''' than 1.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer


        Dim okuri As Integer

        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        Dim left As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            ' left shifts everything after "(-√" by 30 px to make room for the minus sign.
            left = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            left = 0
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 53 + left, 0)
        g.DrawLine(rutopen, 58 + left, 5, 27 * sn.Length + 73 + left, 5)

        ' The closing parenthesis sits at 27n+70+left.
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + left, 0)

        ' For "a" with fugoa -1 and sisu 2, the exponent is at 150 and the width is 38+27+65+30 =
        ' 160. Without the exponent the width would be 140.
        If sisu > 1 Then
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + left, 0)
            okuri = 38 + 27 * sn.Length + 65 + left
        Else
            okuri = 38 + 27 * sn.Length + 45 + left
        End If
        ggb.DrawImage(mgaa, itix, itiy)

        Return okuri

    End Function
    ''' <summary>
    ''' Draws √ssn, optionally with a "2" superscript, and then "×nsn" under the same overline.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer

        Dim okuri As Integer

        ' Only an empty ssn returns 0. nsn may be empty.
        If ssn = "" Then
            Return 0
        End If

        Dim sisuup As Integer

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            ' sisuup pushes "×nsn" 22 px right so it clears the superscript, which is drawn at
            ' 27n+45.
            sisuup = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            sisuup = 0
        End If

        Dim nsnzi As String
        ' An empty nsn sets sisuup to -10 even when sisu > 1, shortening the overline and width.
        If nsn = "" Then
            nsnzi = ""
            sisuup = -10
        Else
            nsnzi = "×" + nsn
        End If
        g.DrawString(nsnzi, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisuup, 0)

        ' nsnzi.Length includes the "×", so it counts as a 27-px character. For ssn "a", nsn "b"
        ' and sisu 2, the overline ends at 54+82+22+27 = 185.
        g.DrawLine(rutopen, 38, 5, 27 * nsnzi.Length + 82 + sisuup + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)

        ' Example: ssn "a", nsn "b", sisu 2 give 38 + 54 + 34 + 22 + 27 = 175.
        okuri = 38 + 27 * nsnzi.Length + 34 + sisuup + 27 * ssn.Length

        Return okuri

    End Function

End Class
