''' <summary>
''' Draws square-root expressions for a lesson on dividing square roots. Each drawing helper clears
''' a shared scratch bitmap (mgaa for one-line radicals, mgbb for two-row fractions), draws a √
''' sign, text and an overline, pastes the strip onto the staging bitmap rutovas at the given point,
''' and returns an estimated width for placing the next piece. Callers clear rutovas, chain helpers,
''' then scale rutovas into a display bitmap. The scratch bitmaps and rutovas are shared, so each
''' helper's output lasts only until the next call. Load draws the a,b formula card; Button1 draws
''' the expression from Form61's values.
''' </summary>
Public Class Form63
    ''' <summary>
    ''' Final image shown in PictureBox1; Button1 never clears it, so each click draws over the
    ''' previous result.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Staging area: every helper pastes its strip here at (itix, itiy), and callers then scale the
    ''' whole 550×400 bitmap into a smaller display image.
    ''' </summary>
    Dim rutovas As New Bitmap(550, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' One-line scratch strip, 80 pixels high; each single-line helper clears and redraws it before
    ''' pasting.
    ''' </summary>
    Dim mgaa As New Bitmap(550, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Two-row scratch, twice the strip's height, for a numerator and denominator separated by a
    ''' fraction bar.
    ''' </summary>
    Dim mgbb As New Bitmap(550, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim img13 As New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' The width formulas below count 27 pixels per character drawn in this 40-point font, so
    ''' changing its size puts overlines and returned widths out of step with the text.
    ''' </summary>
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    Dim rutopen As New Pen(Color.Black, 4)
    Dim fnt As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Needs Form61's PictureBox1 to hold an image when this form loads.
        Dim monban1 As New Bitmap(Form61.PictureBox1.Image)
        g13.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        ' The copy is drawn at 300×60 into a 214×57 bitmap, so its right and bottom edges are cut
        ' off.
        g13.DrawImage(monban1, 0, 0, 300, 60)
        ' The copy can be released because its pixels are already drawn into img13.
        monban1.Dispose()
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
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim f1 As String = Form61.f1
        Dim b1 As String = Form61.b1
        Dim kota1 As Integer = Form61.kota1
        ' Width 1000 is clipped to the bitmap's 550; only the top 160 rows, the height of one
        ' fraction paste, are whitened.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        rutobun(0, 0, f1, b1)
        ' Scales all of rutovas into a 350×250 box, about 0.64 horizontally and 0.625 vertically.
        gg.DrawImage(rutovas, 0, 0, 350, 250)
        Label1.Text = "="
        ' Cleared again so the fraction does not reappear when rutovas is copied a second time.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ruto(0, 0, kota1.ToString)
        ' A 320-pixel width gives this radical a slightly narrower horizontal scale than the
        ' fraction above it.
        gg.DrawImage(rutovas, 0, 70, 320, 250)
        PictureBox1.Image = canvas
    End Sub
    Sub jyouhou()
        ' These locals hide the fields canvas and g inside this method; the helpers it calls still
        ' draw with the field g.
        Dim canvas As New Bitmap(200, 100)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim x0 As Integer
        Label6.Text = "平方根の除法"
        Label7.Text = "a>0,b>0のとき"
        ggb.FillRectangle(Brushes.White, 0, 0, 100, 100)
        ' With "a" and "b" the two-radical fraction returns 38+27+20 = 85, so "=" goes at x 155
        ' and the single radical at x 195.
        x0 = rutobun2(50, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, x0 + 70, 25)
        rutobun(x0 + 60 + 50, 0, "a", "b")
        ' Shrinks the 550×400 staging bitmap to 150×220 inside the 200×100 card, so only its upper
        ' part is visible.
        g.DrawImage(rutovas, 5, 5, 150, 220)
        ' The four fills make a 5-pixel blue frame sized from PictureBox3, not from the local
        ' bitmap.
        g.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, 5)
        g.FillRectangle(Brushes.Blue, 0, 0, 5, PictureBox3.Height)
        g.FillRectangle(Brushes.Blue, PictureBox3.Width - 5, 5, PictureBox3.Width, 160)
        g.FillRectangle(Brushes.Blue, 0, PictureBox3.Height - 5, PictureBox3.Width - 5, PictureBox3.Height)
        g.Dispose()
        PictureBox3.Image = canvas
        ' Clears the region used above so the next drawing starts on white.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    ''' <summary>
    ''' Counts occurrences by deleting them and comparing lengths, e.g. "1×2×3" with "×" gives 5 − 3
    ''' = 2; a multi-character ssc gives occurrences times its length.
    ''' </summary>
    Public Function countchar(ss As String, ssc As String) As Integer
        Dim ssa As String = ss.Replace(ssc, "")
        Return ss.Length - ssa.Length
    End Function
    ''' <summary>
    ''' Estimates a pixel width for an expression: full-width ×, ÷ and ＋ count 31, ASCII '-' and
    ''' parentheses 18, a half-width space 15, a full-width space 40, any other character 30, plus
    ''' 7. For "2×(-3)" this is 2×30 + 31 + 3×18 + 7 = 152.
    ''' </summary>
    Public Function dotsu(sss As String) As Integer
        Dim kakeru, waru As Integer
        Dim minus, kakko1 As Integer
        Dim enzan As Integer
        Dim plus, kakko2 As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        enzan = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko2 = countchar(sss, ")")
        Dim kigou As Integer = minus + kakko1 + kakko2
        Dim hankaku, zenkaku As Integer
        hankaku = countchar(sss, " ")
        zenkaku = countchar(sss, "　")
        Dim mozisu As Integer = sss.Length - enzan - kigou - hankaku - zenkaku
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function
    ''' <summary>
    ''' Draws √ over a squared value, wrapped as "(-sn)" when fugo is −1, with a small "2" exponent
    ''' at the end of the text inside the sign.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If
        Dim tmpn As String
        Dim itigo As Integer
        ' itigo moves the exponent and the returned width: −4 for the longer parenthesised form,
        ' 14 otherwise. For sn "3" and fugo −1, "(-3)" has 4 characters, so the width is
        ' 16+108+11+27−4 = 158.
        If fugo = -1 Then
            '数値前は-
            tmpn = "(-" & sn & ")"
            itigo = -4
        Else
            tmpn = sn
            itigo = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(tmpn, fnbig, Brushes.Black, 16 + 27 + 11, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * tmpn.Length + 16 + 11 + itigo, 6)
        g.DrawLine(rutopen, 16 + 27 + 11, 5, 27 * tmpn.Length + 20 + 16 + 27 + 11, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 16 + 27 * tmpn.Length + 11 + 27 + itigo
        Return tnn2
    End Function
    ''' <summary>
    ''' Draws √usn over √ssn with a fraction bar at y 53; returns 0 and draws nothing if either
    ''' string is empty.
    ''' </summary>
    Public Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        Dim tmpn As String
        If usn.Length > ssn.Length Then
            tmpn = usn
        Else
            tmpn = ssn
        End If
        ' Centres the shorter radical by half its character shortfall. The division gives a Double
        ' that is rounded to even on assignment: a difference of 1 gives 13.5 → 14, a difference
        ' of 3 gives 40.5 → 40.
        Dim adjx As Integer = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, adjx, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + adjx, 56)
            gb.DrawLine(rutopen, 38 + adjx, 60, 27 * ssn.Length + 20 + 38 + adjx, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, adjx, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + adjx, 1)
            gb.DrawLine(rutopen, 38 + adjx, 5, 27 * usn.Length + 20 + 38 + adjx, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        ' The bar spans the longer operand plus 10 pixels so it reaches past both overlines.
        gb.DrawLine(rutopen, 5, 53, 27 * tmpn.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        Dim tnn2 As Integer = 38 + 27 * tmpn.Length + 20
        Return tnn2
    End Function
    ''' <summary>
    ''' Draws √ssn, optionally squared, followed by "×nsn" under one overline.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If ssn = "" Then
            Return 0
        End If
        Dim tmpn As String
        Dim itigo As Integer
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        ' itigo 22 leaves room after ssn for the exponent.
        If sisu > 1 Then
            itigo = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            itigo = 0
        End If
        ' An empty nsn sets itigo to −10 whatever sisu is, so the overline and width shrink even
        ' after the exponent was drawn. For ssn "5", nsn "3" and sisu 2, the width is
        ' 38+54+34+22+27 = 175.
        If nsn = "" Then
            tmpn = ""
            itigo = -10
        Else
            tmpn = "×" & nsn
        End If
        g.DrawString(tmpn, fnbig, Brushes.Black, 27 * ssn.Length + 38 + itigo, 0)
        g.DrawLine(rutopen, 38, 5, 27 * tmpn.Length + 82 + itigo + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 38 + 27 * tmpn.Length + 34 + itigo + 27 * ssn.Length
        Return tnn2
    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn), optionally squared, returning 0 if either factor is empty.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim tmpn As String = nsn & "×" & ssn
        Dim tmp2 As String = tmpn.Replace("(", "")
        tmp2 = tmp2.Replace(")", "")
        Dim itigo As Integer
        '２つの数値を中から入れる時。
        'ただし、（）が内包するものは、1つとしてカウントする。
        Dim nn2 As Integer = (tmpn.Length - tmp2.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(tmpn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            itigo = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * tmpn.Length + 20 + 38 + 7 + itigo, 6)
        Else
            itigo = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * tmpn.Length + 20 + 38 + 28 + itigo - nn2, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 38 + 27 * tmpn.Length + 10 + 18 + 10 + itigo - nn2
        Return tnn2
    End Function
    ''' <summary>
    ''' Four factors under one radical. This helper assumes 26 pixels per character, giving an
    ''' overline end of 26·len+142−nn1 and a width of 26·len+190−nn1.
    ''' </summary>
    Public Function ruto4(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String, sn4 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Or sn4 = "" Then
            Return 0
        End If
        Dim tmpn As String = sn1 & "×" & sn2 & "×" & sn3 & "×" & sn4
        Dim tmp2 As String = tmpn.Replace("(", "")
        tmp2 = tmp2.Replace(")", "")
        '３つの数値を中から入れる時。
        'ただし、（）が内包するものは、1つとしてカウントする。
        Dim nn1 As Integer = (tmpn.Length - tmp2.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(tmpn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 26 * tmpn.Length + 16 + 104 + 27 - 5 - nn1, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 38 + 26 * tmpn.Length + 16 + 104 + 27 + 5 - nn1
        Return tnn2
    End Function
    ''' <summary>
    ''' Three factors with no parenthesis correction: the overline ends at 27·len+106 and the width
    ''' is 27·len+98.
    ''' </summary>
    Public Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then
            Return 0
        End If
        Dim tmpn As String = sn1 & "×" & sn2 & "×" & sn3
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(tmpn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * tmpn.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 38 + 27 * tmpn.Length + 10 + 28 + 22
        Return tnn2
    End Function

    ''' <summary>
    ''' Plain √sn: for "12" the overline runs from 38 to 112 and the width is 102.
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim tnn2 As Integer = 38 + 27 * sn.Length + 10
        Return tnn2
    End Function

    ''' <summary>
    ''' Draws "(√sn)" or "(-√sn)" with an optional power; itigo 30 shifts everything right to make
    ''' room for the minus.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        Dim itigo As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            itigo = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            itigo = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 38 + 15 + itigo, 0)
        g.DrawLine(rutopen, 58 + itigo, 5, 27 * sn.Length + 73 + itigo, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + itigo, 0)
        Dim tnn2 As Integer
        If sisu > 1 Then
            ' sisu is an Integer passed where DrawString takes a string, so it is converted
            ' implicitly; a power adds 20 to the returned width.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + itigo, 0)
            tnn2 = 38 + 27 * sn.Length + 65 + itigo
        Else
            tnn2 = 38 + 27 * sn.Length + 45 + itigo
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        Return tnn2
    End Function
    ''' <summary>
    ''' Draws one radical over the fraction usn/ssn; it returns 0 only when both strings are empty,
    ''' so a single empty operand still draws.
    ''' </summary>
    Public Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim tmpn As String
        If usn.Length > ssn.Length Then
            tmpn = usn
        Else
            tmpn = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        ' Stretching the 80-pixel strip to 160 makes the √ sign tall enough for two rows; because
        ' it covers all of mgbb, it also wipes the previous fraction.
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        ' Whites out a 45×20 patch beside the stretched sign before the new overline is drawn.
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)
        gb.DrawLine(rutopen, 35, 5, 27 * tmpn.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 38 + 2, 54, 27 * tmpn.Length + 20 + 35, 54)
        Dim adjx As Integer = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        ' The longer operand starts at x 38 and the shorter is shifted by adjx, as in the
        ' two-radical fraction.
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + adjx, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + adjx, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        Dim tnn2 As Integer
        tnn2 = 38 + 27 * tmpn.Length + 15
        Return tnn2
    End Function
    ''' <summary>
    ''' A parenthesised radical fraction with an optional leading minus and power.
    ''' </summary>
    Public Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim tmpn As String
        If usn.Length > ssn.Length Then
            tmpn = usn
        Else
            tmpn = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If
        Dim tnn2 As Integer
        Dim itigo As Integer
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        If fugoa = -1 Then
            ' The spaces leave room for a minus drawn after stretching, so it stays normal size
            ' and sits midway between the rows.
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            itigo = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            itigo = -2
        End If
        ' tnn2 first holds the x of ")" and is replaced by the returned width further down.
        tnn2 = 38 + 27 * tmpn.Length + 17 + 20 + itigo
        g.DrawString(")", fnbig, Brushes.Black, tnn2, 0)

        gb.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        ' The parentheses and √ drawn on the strip are stretched to full height here, while the
        ' operands drawn afterwards keep their normal size.
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        End If
        gb.FillRectangle(Brushes.White, 38 + 16 + 2 + itigo, 0, 45, 20)
        gb.DrawLine(rutopen, 53 + itigo, 5, 27 * tmpn.Length + 78 + itigo, 5)
        gb.DrawLine(rutopen, 60 + itigo, 54, 27 * tmpn.Length + 75 + itigo, 54)
        Dim adjx As Integer = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 15 + 5 + itigo, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 15 + 5 + adjx + itigo, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + 15 + 5 + adjx + itigo, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + 15 + 5 + itigo, 50)
        End If

        ' The power is drawn on the stretched image, so it stays small and sits at the top right.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * tmpn.Length + 55 + itigo, 0)
            tnn2 = 38 + 27 * tmpn.Length + 60 + itigo
        Else
            tnn2 = 38 + 27 * tmpn.Length + 53 + itigo
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        Return tnn2
    End Function
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ' Clicking the formula card opens Form17.
        Form17.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form64.Show()
    End Sub
End Class
