''' <summary>
''' Draws a fixed set of square-root identities as images and shows them in two picture boxes. Each
''' ruto* function paints one radical expression (root sign, radicand, overline and optional
''' exponent) into the 1000×80 strip mgaa through g. It then copies that whole strip onto the canvas
''' rutovas at the given position and returns an estimated width, so the caller can place the next
''' symbol after it. Button1_Click clears rutovas before each row, composes one identity from these
''' functions and plain DrawString calls, then shrinks the canvas into one row of a new 450×500
''' bitmap. Widths come from a fixed 27 pixels per character, not from measured text.
''' </summary>
Public Class Form15
    ''' <summary>
    ''' Staging canvas: each row is composed here at full size and later scaled down into the
    ''' displayed bitmap.
    ''' </summary>
    Dim rutovas As New Bitmap(1000, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' Scratch strip for a single radical. The whole strip, white background included, is copied
    ''' onto rutovas, so anything already drawn to the right of the copy position is painted over;
    ''' callers therefore draw following symbols only after the copy.
    ''' </summary>
    Dim mgaa As New Bitmap(1000, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    Dim mgbb As New Bitmap(1000, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    Dim fnbig As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)

    Dim rutopen As New Pen(Color.Black, 4)

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim mik2 As New Bitmap(450, 500)
        Dim gmi2 As Graphics = Graphics.FromImage(mik2)
        ' p starts at 0, so the heading is drawn at the left edge.
        Dim p, kazu As Integer
        gmi2.FillRectangle(Brushes.White, 0, 0, PictureBox1.Width, PictureBox1.Height)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        Dim s As String = "a＞0, b＞0のとき"
        ggb.DrawString(s, fnbig, Brushes.Black, p, 0)
        ' The 1000×400 canvas is squeezed into 350×200, half its height, so an 80-pixel strip
        ' becomes a 40-pixel row, matching the 40-pixel step between the y offsets below.
        gmi2.DrawImage(rutovas, 20, 0, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' For "a" with exponent 2, rutokakko returns 38+27+65 = 130, so " = a" starts just past
        ' the exponent.
        p = rutokakko(0, 0, 0, "a", 2)
        s = " = a"
        ggb.DrawString(s, fnbig, Brushes.Black, p, 0)
        gmi2.DrawImage(rutovas, 50, 40, 350, 200)


        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' A sign of -1 puts a minus inside the bracket and shifts everything after it by 30, so p
        ' is 160 here.
        p = rutokakko(0, 0, -1, "a", 2)
        s = " = a"
        ggb.DrawString(s, fnbig, Brushes.Black, p, 0)
        gmi2.DrawImage(rutovas, 50, 80, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 300)
        ' For "a" with sign 1, rutonaka2 returns 38+27+11+14 = 90.
        p = rutonaka2(0, 0, 1, "a")
        s = " = a"
        ggb.DrawString(s, fnbig, Brushes.Black, p, 0)
        gmi2.DrawImage(rutovas, 50, 120, 350, 200)


        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ' ruto("a") returns 38+27+10 = 75, so p is 85 and "×" sits 10 px after the root.
        p = ruto(0, 0, "a") + 10
        ggb.DrawString("×", fnbig, Brushes.Black, p, 0)
        ' ruto returns a width relative to its own start, not an x position. Adding 60 covers its
        ' 50 px offset plus a 10 px gap; with "b", kazu is 135 and "=" lands at 220.
        kazu = ruto(p + 50, 0, "b") + 60
        ggb.DrawString("=", fnbig, Brushes.Black, p + kazu, 0)
        ruto(p + kazu + 50, 0, "ab")
        gmi2.DrawImage(rutovas, 50, 160, 350, 200)

        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ' For radicand "a" squared followed by "b", rutosoto3 returns 38+27+34+12+27+10 = 148, so
        ' p is 158.
        p = rutosoto3(0, 0, "b", "a", 2) + 10
        ggb.DrawString("=", fnbig, Brushes.Black, p, 0)
        ggb.DrawString("a", fnbig, Brushes.Black, p + 60, 0)
        ruto(p + 60 + 30, 0, "b")
        gmi2.DrawImage(rutovas, 50, 200, 350, 200)
        gmi2.Dispose()
        ' Each click allocates a new bitmap, so the previous one is released before it is
        ' replaced.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = mik2
    End Sub
    ''' <summary>
    ''' Draws a root over "nsn×ssn". When sisu &gt; 1, an exponent 2 follows the whole product and
    ''' sisusa 7 lengthens both the overline and the returned width. For "a","b" with sisu 2 the
    ''' width is 38+81+10+18+10+7 = 164.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        ' If either part is empty, nothing is drawn and 0 is returned.
        If nsn = "" Or ssn = "" Then Return 0
        Dim sn As String = nsn + "×" + ssn
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)

        Dim sisusa As Integer
        If sisu > 1 Then
            sisusa = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sn.Length + 20 + 38 + 7 + sisusa, 6)
        Else
            sisusa = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38 + 28 + sisusa, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim sannk As Integer = 38 + 27 * sn.Length + 10 + 18 + 10 + sisusa
        Return sannk
    End Function
    ''' <summary>
    ''' Renders the title onto the shared canvas and shows it scaled to 400×300 in PictureBox2.
    ''' </summary>
    Private Sub Form15_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mik2 As New Bitmap(450, 500)
        Dim gmi2 As Graphics = Graphics.FromImage(mik2)
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 100)
        ggb.DrawString("平方根の乗法の基本規則", fnbig, Brushes.Fuchsia, 0, 0)
        gmi2.DrawImage(rutovas, 0, 0, 400, 300)
        PictureBox2.Image = mik2
    End Sub

    ''' <summary>
    ''' Plain root over sn. For "a" the overline runs from x 38 to 85 and the returned width is 75.
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim sannk As Integer = 38 + 27 * sn.Length + 10
        Return sannk
    End Function
    ''' <summary>
    ''' Draws (√sn1×√sn2) with an optional exponent 2 after the bracket. i1 tracks the x of the
    ''' second factor and i2 the end of its radicand. For "a","b" with sisu 2: i1 is 87, then 159;
    ''' i2 is 186; the return is 271.
    ''' </summary>
    Public Function rutokakko3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sisu As Integer) As Integer
        If sn1 = "" Or sn2 = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn1, fnbig, Brushes.Black, 38 + 15, 0)
        g.DrawLine(rutopen, 38 + 20, 5, 27 * sn1.Length + 38 + 35, 5)

        Dim i1 As Integer = 27 * sn1.Length + 38 + 22
        g.DrawString("×√", fnbig, Brushes.Black, i1, 0)
        g.DrawString(sn2, fnbig, Brushes.Black, i1 + 90, 0)
        i1 += 34 + 38
        Dim i2 As Integer = 27 * sn2.Length + i1
        g.DrawLine(rutopen, i1 + 16, 5, i2 + 38, 5)
        g.DrawString(")", fnbig, Brushes.Black, i2 + 35, 0)

        ' Without an exponent, room is left only for ")"; the exponent adds 20 px more.
        If sisu < 2 Then
            i2 += 65
        Else
            g.DrawString("2", fnsisu, Brushes.Black, i2 + 60, 0)
            i2 += 85
        End If

        ggb.DrawImage(mgaa, itix, itiy)
        Return i2
    End Function
    ''' <summary>
    ''' Draws (√sn), or (-√sn) when fugoa is -1; any other fugoa gives the positive form. fgu shifts
    ''' everything after the opening bracket by 30 px for the negative form.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 1000, 80)
        Dim sa, fgu As Integer
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            fgu = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            fgu = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + fgu, 0)
        g.DrawLine(rutopen, 58 + fgu, 5, 27 * sn.Length + 73 + fgu, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + fgu, 0)
        If sisu > 1 Then
            ' sisu is drawn as its own number, unlike the fixed "2" used by the other functions.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + fgu, 0)
            sa = 38 + 27 * sn.Length + 65 + fgu
        Else
            sa = 38 + 27 * sn.Length + 45 + fgu
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        Return sa
    End Function
    ''' <summary>
    ''' Draws a root over ssn, optionally squared, followed by "×nsn" under the same overline.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If ssn = "" Then Return 0

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim sn As String
        Dim sisusa As Integer
        If sisu > 1 Then
            sisusa = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            sisusa = 0
        End If
        ' An empty nsn resets sisusa to -10 even when an exponent was drawn, so the overline and
        ' width then drop the exponent's 22 px.
        If nsn = "" Then
            sn = ""
            sisusa = -10
        Else
            sn = "×" + nsn
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisusa, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 82 + sisusa + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ' For ssn "a", nsn "b", sisu 2: 38+54+34+22+27 = 175.
        Dim sannk As Integer = 38 + 27 * sn.Length + 34 + sisusa + 27 * ssn.Length

        Return sannk
    End Function
    ''' <summary>
    ''' Draws a root over sn squared, or over (-sn) squared when fugo is -1. The exponent is always
    ''' drawn; sisusa is -4 for the bracketed form and 14 otherwise.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim sn2 As String
        Dim sisusa
        If sn = "" Then
            Return 0

        Else
            If fugo = -1 Then
                sn2 = "(-" + sn + ")"
                sisusa = -4
            Else
                sn2 = sn
                sisusa = 14
            End If

            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(sn2, fnbig, Brushes.Black, 38, 0)
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sn2.Length + 38 - 8 + sisusa, 6)

            g.DrawLine(rutopen, 38, 5, 27 * sn2.Length + 20 + 38 + sisusa, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            Dim sannk As Integer = 38 + 27 * sn2.Length + 11 + sisusa
            Return sannk

        End If
    End Function
    ''' <summary>
    ''' Like rutosoto, but nsn follows the radicand directly without "×", 15 px further right, and
    ''' the returned width has 10 px extra padding.
    ''' </summary>
    Public Function rutosoto3(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        If ssn = "" Then Return 0

        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)

        Dim sn As String
        Dim sisusa As Integer
        If sisu > 1 Then
            sisusa = 12
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + sisusa, 6)
        Else
            sisusa = 0
        End If
        ' Same reset as in rutosoto: an empty nsn discards the exponent's shift.
        If nsn = "" Then
            sn = ""
            sisusa = -10
        Else
            sn = nsn
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 27 * ssn.Length + 38 + sisusa + 15, 0)

        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 80 + sisusa + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        Dim sannk As Integer = 38 + 27 * sn.Length + 34 + sisusa + 27 * ssn.Length + 10
        Return sannk
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form16.Show()
    End Sub

    Private Sub Form15_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Each Graphics is listed before the bitmap it draws on, so it is disposed first.
        For Each d As IDisposable In New IDisposable() {ggb, rutovas, g, mgaa, gb, mgbb, fnbig, fnsisu, fnt3, rutopen}
            d.Dispose()
        Next
    End Sub
End Class
