''' <summary>
''' Renders, as images built from text and hand-drawn radical signs, a proof that √a×√b equals
''' √(a×b) for positive a and b. Five helper functions each paint one radical expression into a
''' shared strip bitmap and stamp that strip onto the shared line canvas rutovas at a given
''' position. Each helper returns an x offset, which the caller adds to place the next token. Load
''' composes the title line into PictureBox2. Button1_Click builds each proof row in turn on
''' rutovas, copies it shrunk into an output bitmap at rising y, then shows that bitmap in
''' PictureBox1. Because every helper reuses the same strip and canvas, each row must be copied out
''' before the next is drawn.
''' </summary>
Public Class Form14
    Dim rutovas As New Bitmap(1000, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Single-line strip the helpers paint through g before stamping it onto rutovas; its 80-pixel
    ''' height fits one line in fnbig.
    ''' </summary>
    Dim mgaa As New Bitmap(1000, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Double-height strip used only by rutobunkakko, so a numerator can sit above a denominator.
    ''' </summary>
    Dim mgbb As New Bitmap(1000, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As New Font("ＭＳ Ｐゴシック", 18)
    Dim rutopen As New Pen(Color.Black, 4)
    ''' <summary>
    ''' Each block blanks the top of rutovas and draws text and radicals left to right using the
    ''' returned offsets. It then copies the whole 1000×400 canvas, shrunk to 350×200, into b. That
    ''' scales x by 0.35 and y by 0.5.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim b As New Bitmap(450, 500)
        Dim dg As Graphics = Graphics.FromImage(b)
        Dim ita As Integer
        Dim itb As Integer

        '描画用のペンやブラシを作成
        dg.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("a＞0，b＞0とすると", fnbig, Brushes.Black, 0, 0)
        dg.DrawImage(rutovas, 0, 0, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ' With sisu 2 and the one-letter "a", rutokakko returns 38+27+65 = 130, so the following
        ' text starts at x 130.
        ita = rutokakko(0, 0, 1, "a", 2)
        ggb.DrawString("=aだから", fnbig, Brushes.Black, ita, 0)
        dg.DrawImage(rutovas, 0, 40, 350, 200)

        ita = rutokakko3(0, 0, "a", "b", 2)
        ' itb has not been assigned yet, so as a fresh Integer local it is 0 here.
        ggb.DrawString("=", fnbig, Brushes.Black, ita + itb, 0)
        itb = rutokakko3(ita + 40, 0, "a", "b", 0)
        ggb.DrawString("×", fnbig, Brushes.Black, ita + itb + 40, 0)
        ' With "a" and "b", ita is 271 (exponent) and itb is 251 (none), so this third bracket
        ' starts at 271+251+100 = 622.
        itb = rutokakko3(ita + itb + 60 + 40, 0, "a", "b", 0)
        dg.DrawImage(rutovas, 0, 80, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 200, 100)
        ggb.DrawString("=", fnbig, Brushes.Black, 0, 0)
        ita = ruto(40, 0, "a") + 40
        ggb.DrawString("×", fnbig, Brushes.Black, ita, 0)
        itb = ruto(ita + 60, 0, "a") + 60
        ggb.DrawString("×", fnbig, Brushes.Black, itb + ita, 0)
        ' For one-letter roots ita is 115 and itb is 135, and this root returns 75. The +40 and
        ' -40 cancel, giving 75+60+135+115 = 385.
        ita = ruto(ita + itb + 60, 0, "b") + 60 + 40 + itb + ita - 40
        ggb.DrawString("×", fnbig, Brushes.Black, ita, 0)
        itb = ruto(ita + 60, 0, "b")
        dg.DrawImage(rutovas, 80, 120, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 200, 100)
        ggb.DrawString("=", fnbig, Brushes.Black, 0, 0)
        ita = rutokakko(40, 0, 1, "a", 2) + 40
        ggb.DrawString("×", fnbig, Brushes.Black, ita, 0)
        itb = rutokakko(ita + 60, 0, 1, "b", 2) + 60
        dg.DrawImage(rutovas, 80, 160, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 500, 100)
        ggb.DrawString("=a×b", fnbig, Brushes.Black, 0, 0)
        dg.DrawImage(rutovas, 80, 200, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 500, 100)
        ggb.DrawString("したがって，", fnbig, Brushes.Black, 0, 0)
        ' Returns 251 for "a" and "b" without an exponent, so "は，" at ita+310 sits just past the
        ' bracket drawn from x 300.
        ita = rutokakko3(300, 0, "a", "b", 0)
        ggb.DrawString("は，", fnbig, Brushes.Black, ita + 310, 0)
        dg.DrawImage(rutovas, 0, 240, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("　　a×bの平方根のうち正のほうである。", fnbig, Brushes.Black, 0, 0)
        dg.DrawImage(rutovas, 0, 280, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("また，(", fnbig, Brushes.Black, 0, 0)
        ' For one-letter names rutosoto returns 153, which positions the closing ")" at 313 and
        ' its exponent after it.
        ita = rutosoto(150, 0, "b", "a", 0)
        ggb.DrawString(")", fnbig, Brushes.Black, ita + 160, 0)
        ggb.DrawString("2", fnsisu, Brushes.Black, ita + 190, 0)
        ggb.DrawString("=a×bより，", fnbig, Brushes.Black, ita + 210, 0)
        itb = rutosoto(ita + 480, 0, "b", "a", 0)
        ggb.DrawString("も", fnbig, Brushes.Black, ita + itb + 490, 0)
        dg.DrawImage(rutovas, 0, 320, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("　　a×bの平方根のうち正のほうである。", fnbig, Brushes.Black, 0, 0)
        dg.DrawImage(rutovas, 0, 360, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("よって，", fnbig, Brushes.Black, 0, 0)
        dg.DrawImage(rutovas, 0, 400, 350, 200)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ita = ruto(100, 0, "a") + 10
        ggb.DrawString("×", fnbig, Brushes.Black, ita + 100, 0)
        itb = ruto(ita + 150, 0, "b") + 60
        ggb.DrawString("=", fnbig, Brushes.Black, ita + itb + 100, 0)
        itb = rutosoto(ita + itb + 150, 0, "b", "a", 0)

        dg.DrawImage(rutovas, 0, 440, 350, 200)
        dg.Dispose()
        ' The previous image is disposed before b replaces it, so repeated clicks do not pile up
        ' bitmaps.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = b
    End Sub
    ''' <summary>
    ''' Draws a bracketed radical over a fraction, with usn above ssn and an optional minus and
    ''' exponent. mgaa is painted first and stretched into mgbb. The overlines, fraction bar and
    ''' strings are then drawn at the doubled height, and mgbb is stamped at (itix, itiy). Returns
    ''' the x just past the bracket or exponent.
    ''' </summary>
    Public Function rutobunkakko(ByVal itix As Integer,
                                 ByVal itiy As Integer,
                                 ByVal fugoa As Integer,
                                 ByVal usn As String,
                                 ByVal ssn As String,
                                 ByVal sisu As Integer) As Integer
        Dim ita As Integer
        Dim itb As Integer
        Dim ss As String
        Dim itc As Integer

        ' ss is the longer string and sets every width; on equal lengths ssn is chosen.
        If usn.Length > ssn.Length Then
            ss = usn
        Else
            ss = ssn
        End If
        ' Nothing is drawn only when both are empty; a single empty string still gets brackets and
        ' a bar.
        If ssn = "" And usn = "" Then
            Return 0
        Else

            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            ' fugoa -1 leaves room for a minus and shifts the rest right by itc 30; otherwise itc
            ' -2 pulls it 2 pixels left.
            If fugoa = -1 Then
                'マイナスがある時
                g.DrawString("(  √", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
                itc = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
                itc = -2
            End If
            '↑の場合, 38+27*3+17は上底の横だけの長さ
            ita = 38 + 27 * ss.Length + 17 + 20 + itc
            ' This ita only places the closing bracket; it is recomputed below for the return
            ' value.
            g.DrawString(")", fnbig, Brushes.Black, ita, 0) 'フォント, ブラシ, 位置

            '描画用のペンやブラシを作成
            gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' The 1000x80 strip is stretched into 1000x160, which doubles it down only.
            gb.DrawImage(mgaa, 0, 0, 1000, 160)
            If fugoa = -1 Then
                ' Drawn directly on mgbb after stretching, so the minus keeps its normal height.
                gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
            End If
            gb.FillRectangle(Brushes.White, 56 + itc, 0, 45, 20)
            gb.DrawLine(rutopen, 53 + itc, 5, 27 * ss.Length + 78 + itc, 5)
            ' The line at y 5 is the radical's overline; this one at y 54 is the bar between usn
            ' at y 3 and ssn at y 50.
            gb.DrawLine(rutopen, 60 + itc, 54, 27 * ss.Length + 75 + itc, 54)
            ' Centres the shorter string. For "ab" over "c" this is 27/2 = 13.5, stored as 14
            ' because VB rounds half to even when assigning to an Integer.
            itb = Math.Abs(usn.Length - ssn.Length) * 27 / 2

            If usn.Length > ssn.Length Then
                gb.DrawString(usn, fnbig, Brushes.Black, 58 + itc, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 58 + itb + itc, 50)
            Else
                gb.DrawString(usn, fnbig, Brushes.Black, 58 + itb + itc, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 58 + itc, 50)
            End If

            ' The exponent area adds 7 pixels to the return. With a one-letter ss and no minus,
            ' the result is 38+27+60-2 = 123 instead of 116.
            If sisu > 1 Then
                gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * ss.Length + 55 + itc, 0)
                ita = 38 + 27 * ss.Length + 60 + itc
            Else
                ita = 38 + 27 * ss.Length + 53 + itc
            End If

            ' mgbb is 160 high, so this expression reaches twice as far down rutovas as the
            ' single-line helpers.
            ggb.DrawImage(mgbb, itix, itiy)
            Return ita
        End If

    End Function
    ''' <summary>
    ''' Draws the title line once. With one-letter names, "×" sits at 85, the second root ends at
    ''' itb 135, "=" at 220, and the closing text at 460.
    ''' </summary>
    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim b As New Bitmap(450, 500)
        Dim dg As Graphics = Graphics.FromImage(b)
        Dim ita As Integer
        Dim itb As Integer

        '描画用のペンやブラシを作成
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ita = ruto(0, 0, "a") + 10
        ggb.DrawString("×", fnbig, Brushes.Black, ita, 0)
        itb = ruto(ita + 50, 0, "b") + 60
        ggb.DrawString("=", fnbig, Brushes.Black, ita + itb, 0)
        rutosoto(ita + itb + 50, 0, "b", "a", 0)
        ggb.DrawString("の証明", fnbig, Brushes.Black, ita + itb + 240, 0)
        ' Shrinks the 1000×400 canvas into 400×300, scaling x by 0.4 and y by 0.75.
        dg.DrawImage(rutovas, 0, 0, 400, 300)

        PictureBox2.Image = b

    End Sub
    ''' <summary>
    ''' Draws √sn with an overline into mgaa, stamps it, and returns its width. The width assumes 27
    ''' pixels per character after a 38-pixel radical sign. An empty sn draws nothing and returns 0.
    ''' </summary>
    Public Function ruto(ByVal itix As Integer,
                         ByVal itiy As Integer,
                         ByVal sn As String) As Integer

        Dim ita As Integer
        If sn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
            g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
            g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            ' For one letter this is 38+27+10 = 75, while the overline ends at 85.
            ita = 38 + 27 * sn.Length + 10
            Return ita
        End If
    End Function

    ''' <summary>
    ''' Draws (√sn1×√sn2) with an optional exponent into mgaa and stamps it. If either name is empty
    ''' it draws nothing and returns 0. For "a" and "b" it returns 271 with the exponent or 251
    ''' without.
    ''' </summary>
    Public Function rutokakko3(ByVal itix As Integer, ByVal itiy As Integer, ByVal sn1 As String, ByVal sn2 As String, ByVal sisu As Integer) As Integer
        Dim ita As Integer
        Dim itb As Integer

        If sn1 = "" Or sn2 = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
            g.DrawString(sn1, fnbig, Brushes.Black, 53, 0)
            g.DrawLine(rutopen, 58, 5, 27 * sn1.Length + 73, 5)
            ita = 27 * sn1.Length + 60
            g.DrawString("×√", fnbig, Brushes.Black, ita, 0)

            g.DrawString(sn2, fnbig, Brushes.Black, ita + 90, 0)

            ' Steps back 18 from the second name's x so its overline starts 2 pixels before that
            ' name.
            ita = ita + 90 - 18
            itb = 27 * sn2.Length + ita
            g.DrawLine(rutopen, ita + 16, 5, itb + 38, 5)

            g.DrawString(")", fnbig, Brushes.Black, itb + 35, 0)

            ' Any sisu of 2 or more prints the fixed digit "2".
            If sisu >= 2 Then
                g.DrawString("2", fnsisu, Brushes.Black, itb + 60, 0)
                itb = itb + 85
            Else
                itb = itb + 65
            End If

            ggb.DrawImage(mgaa, itix, itiy)  'DrawImageはグラフィックメソッドであるため, ggbへの代入の際に適用される
            Return itb
        End If

    End Function
    ''' <summary>
    ''' Draws (√sn) or, with fugoa -1, (-√sn) shifted 30 pixels right, plus an optional exponent. An
    ''' empty sn returns 0.
    ''' </summary>
    Public Function rutokakko(ByVal itix As Integer, ByVal itiy As Integer, ByVal fugoa As Integer, ByVal sn As String, ByVal sisu As Integer) As Integer
        Dim ita As Integer
        Dim itc As Integer

        If sn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
            If fugoa = -1 Then
                '-が1つめに来る時
                g.DrawString("(-√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
                itc = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
                itc = 0
            End If

            g.DrawString(sn, fnbig, Brushes.Black, 53 + itc, 0)
            g.DrawLine(rutopen, 58 + itc, 5, 27 * sn.Length + 73 + itc, 5)
            g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + itc, 0) 'フォント, ブラシ, 位置
            ' sisu above 1 is printed as its own value in the small font.
            If sisu > 1 Then
                g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + itc, 0)
                ita = 38 + 27 * sn.Length + 65 + itc
            Else
                ita = 38 + 27 * sn.Length + 45 + itc
            End If

            ggb.DrawImage(mgaa, itix, itiy)
            Return ita
        End If
    End Function
    ''' <summary>
    ''' Draws √ssn followed by "×nsn", with an optional small 2 after ssn. Returns the width, or 0
    ''' when ssn is empty whatever nsn holds.
    ''' </summary>
    Public Function rutosoto(ByVal itix As Integer,
                             ByVal itiy As Integer,
                             ByVal nsn As String,
                             ByVal ssn As String,
                             ByVal sisu As Integer) As Integer
        Dim ita As Integer
        Dim ss As String
        Dim itc As Integer

        If ssn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0) 'フォント, ブラシ, 位置
            g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

            If sisu > 1 Then
                itc = 22
                g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)

            Else
                itc = 0
            End If

            ' When nsn is empty, itc becomes -10 whatever sisu was, replacing the 22 set for the
            ' exponent.
            If nsn = "" Then
                ss = ""
                itc = -10
            Else
                ss = "×" + nsn
            End If
            g.DrawString(ss, fnbig, Brushes.Black, 27 * ssn.Length + 38 + itc, 0) 'フォント, ブラシ, 位置
            ' The overline's length includes ss, so it covers the product and not only ssn;
            ' ("b","a") therefore shows a×b under one radical.
            g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 82 + itc + 27 * ssn.Length, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            ' For ("b","a") with no exponent, ss is "×b", giving 38+54+34+0+27 = 153.
            ita = 38 + 27 * ss.Length + 34 + itc + 27 * ssn.Length
            Return ita
        End If

    End Function

End Class
