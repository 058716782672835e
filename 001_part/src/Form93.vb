''' <summary>
''' Shows, step by step, how a quotient of square roots whose parts come from Form91 is simplified,
''' plus a small reference card for the rule √a/√b = √(a/b). Each drawing helper paints one formula
''' piece into a shared scratch bitmap. That bitmap is either mgaa (one 80 px row, through g) or
''' mgbb (two rows, 160 px, through gb). The helper then copies it onto rutovas at the requested
''' position through ggb and returns the width it used, so a caller can place the next piece.
''' Button1_Click scales rutovas into successive bands of canvas, which PictureBox1 displays.
''' Because the scratch bitmaps and rutovas are shared, each helper's output must be copied out
''' before the next helper redraws them.
''' </summary>
Public Class Form93
    ''' <summary>
    ''' Final picture shown in PictureBox1; Button1_Click stacks the scaled steps into it at y = 0,
    ''' 80, 160 and 240.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Staging surface. Helpers copy their scratch images here, and it is scaled down (550 wide to
    ''' 350 or 320) when copied onto canvas or onto the reference card.
    ''' </summary>
    Private rutovas As New Bitmap(550, 400)
    Private ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' One-row scratch image, 80 px tall, for single-line roots; rutobun and rutobunkakko also
    ''' stretch it into two rows.
    ''' </summary>
    Private mgaa As New Bitmap(550, 80)
    Private g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Two-row scratch image, 160 px tall: numerator row near y = 0, denominator row near y = 55,
    ''' fraction bar near y = 53.
    ''' </summary>
    Private mgbb As New Bitmap(550, 160)
    Private gb As Graphics = Graphics.FromImage(mgbb)
    ''' <summary>
    ''' Thumbnail of Form91's picture, shown in PictureBox2.
    ''' </summary>
    Private img13 As New Bitmap(214, 57)
    Private g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' Main face; the layout arithmetic throughout assumes about 27 px per character in it and 38
    ''' px for the √ glyph.
    ''' </summary>
    Private fnbig As New Font("ＭＳ Ｐゴシック", 40)
    ''' <summary>
    ''' Smaller face for exponents drawn beside a radicand.
    ''' </summary>
    Private fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' Draws every vinculum and fraction bar.
    ''' </summary>
    Private rutopen As New Pen(Color.Black, 4)
    Private fnt As New Font("ＭＳ Ｐゴシック", 40)
    Private fnt2 As New Font("ＭＳ Ｐゴシック", 20)
    Private fnt3 As New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random
    Dim fatai As Integer
    Private Sub Form93_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Drawing is done from a new Bitmap built from Form91's image, and that copy is disposed
        ' right after use.
        Dim tm As New Bitmap(Form91.PictureBox1.Image)
        g13.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g13.DrawImage(tm, 0, 0, 300, 60)
        tm.Dispose()
        PictureBox2.Image = img13
        ' Labels start blank; Button1_Click puts the "=" signs between the steps it draws.
        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
        ' Runs after the labels are cleared, so the captions it gives Label6 and Label7 survive.
        jyouhou()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Local copies of Form91's values. As their use in rutoyurika shows, f1/b1 (fa1/ba1) are
        ' the numerator and denominator coefficients and f2/b2 (fa2/ba2) the radicands; the
        ' reductions below change only these locals.
        Dim fa1 As Integer = Form91.fa1
        Dim fa2 As Integer = Form91.fa2
        Dim ba1 As Integer = Form91.ba1
        Dim ba2 As Integer = Form91.ba2
        Dim f1 As String = Form91.f1
        Dim f2 As String = Form91.f2
        Dim b1 As String = Form91.b1
        Dim b2 As String = Form91.b2
        Dim kota1st As String = Form91.kota1st
        Dim kota2st As String = Form91.kota2st
        Dim soto As Integer = Form91.soto
        Dim naka As Integer = Form91.naka
        Dim kotasoto As String = Form91.kotasoto
        Dim monpattern As Integer = Form91.monpattern
        Dim saisyoukkata As Integer
        Dim bsaisyo As Integer

        ' Clears the two-row strip that the helpers use, so a helper that returns early on empty
        ' input leaves white instead of an older step.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        ' First band: the starting quotient, drawn with the unreduced values.
        rutobun3(0, 15, f1, b1, f2, b2)
        gg.DrawImage(rutovas, 0, 0, 350, 250)
        ' Pattern 1 uses Form91's numbers as they are; any other pattern first divides
        ' coefficients and radicands by their common divisors.
        If monpattern = 1 Then
            Label1.Text = "="
            ' Equal radicands cancel, so the only further row is the plain fraction
            ' kota1st/kota2st.
            If ba2 = fa2 Then
                bun(0, 0, kota1st, kota2st)
                gg.DrawImage(rutovas, 0, 80, 350, 250)
            Else
                ' Otherwise three more rows: both parts multiplied by √b2, then the numerator
                ' merged under one root over b1×b2, then a row built from kotasoto, naka and
                ' kota2st.
                rutoyurika(0, 0, f1, b1, f2, b2)
                gg.DrawImage(rutovas, 0, 80, 350, 250)
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
                rutoyurika1(0, 0, f1, b1, f2, b2)
                gg.DrawImage(rutovas, 0, 160, 320, 250)
                Label3.Text = "="
                ' rutobun4 may copy its image 25 px lower, so without this clear the top of the
                ' previous step would stay visible.
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
                rutobun4(0, 0, kotasoto, kota2st, naka.ToString)
                gg.DrawImage(rutovas, 0, 240, 320, 250)
            End If
        Else
            ' Takes the largest i from 1 to 100 that divides both radicands, e.g. 12 and 18 give
            ' 6. If both are 0, every i divides them and the result is 100.
            saisyoukkata = 1
            For i = 1 To 100
                If fa2 Mod i = 0 And ba2 Mod i = 0 Then
                    saisyoukkata = i
                End If
            Next
            ' Same search for the two coefficients.
            bsaisyo = 1
            For i = 1 To 100
                If fa1 Mod i = 0 And ba1 Mod i = 0 Then
                    bsaisyo = i
                End If
            Next
            ' Each divisor divides its pair exactly, so the Double quotient converts back to
            ' Integer without rounding; radicands 12 and 18 become 2 and 3.
            fa1 = fa1 / bsaisyo
            ba1 = ba1 / bsaisyo
            fa2 = fa2 / saisyoukkata
            ba2 = ba2 / saisyoukkata
            ' The strings are rebuilt so the helpers draw the reduced numbers; kota1st, kota2st,
            ' kotasoto and naka stay as Form91 supplied them.
            f1 = fa1.ToString
            f2 = fa2.ToString
            b1 = ba1.ToString
            b2 = ba2.ToString
            Label1.Text = "="
            ' Compared after reduction; any equal pair, e.g. 5 and 5, has itself as divisor and
            ' becomes 1 and 1.
            If ba2 = fa2 Then
                bun(0, 0, kota1st, kota2st)
                gg.DrawImage(rutovas, 0, 80, 350, 250)
            Else
                rutoyurika(0, 0, f1, b1, f2, b2)
                gg.DrawImage(rutovas, 0, 80, 350, 250)
                Label2.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
                rutoyurika1(0, 0, f1, b1, f2, b2)
                gg.DrawImage(rutovas, 0, 160, 320, 250)
                Label3.Text = "="
                ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
                rutobun4(0, 0, kotasoto, kota2st, naka.ToString)
                gg.DrawImage(rutovas, 0, 240, 320, 250)
            End If
        End If

        PictureBox1.Image = canvas

    End Sub
    ''' <summary>
    ''' Plain fraction usn/ssn with no root. The longer string sets the bar length and the shorter
    ''' one is shifted right by half the length difference: usn "12" and ssn "5" give 27/2 = 13.5,
    ''' stored as 14. If both are empty, it returns 0 without drawing.
    ''' </summary>
    Public Function bun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim itox As Integer
        Dim siita As Integer
        Dim bsaisyo As String
        If usn.Length > ssn.Length Then
            bsaisyo = usn
        Else
            bsaisyo = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        End If
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' A denominator of "1" draws only usn, at mid-height (y = 25), and the function returns 0
        ' because itox is set only in the fraction branch.
        If ssn = "1" Then
            gb.DrawString(usn, fnbig, Brushes.Black, 0, 25)
            ggb.DrawImage(mgbb, itix, itiy)
        Else
            gb.DrawLine(rutopen, 0, 54, 27 * bsaisyo.Length + 35, 54)
            siita = Math.Abs(usn.Length - ssn.Length) * 27 / 2
            If usn.Length > ssn.Length Then
                gb.DrawString(usn, fnbig, Brushes.Black, 10, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 10 + siita, 50)
            Else
                gb.DrawString(usn, fnbig, Brushes.Black, 10 + siita, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 10, 50)
            End If
            ggb.DrawImage(mgbb, itix, itiy)
            ' Width is a 38 px lead plus 27 px per character plus a 15 px gap, e.g. 107 for "12".
            itox = 38 + 27 * bsaisyo.Length + 15
        End If
        Return itox
    End Function
    ''' <summary>
    ''' Draws the quotient musn√usn over mssn√ssn after dropping redundant 1s and centring the
    ''' shorter row under or over the longer one.
    ''' </summary>
    Public Function rutobun3(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        ' A "1" coefficient is dropped unless the radicand is also "1", in which case the row
        ' becomes the plain number 1; a "1" radicand is dropped, leaving only the coefficient.
        If musn = "1" Then
            If usn = "1" Then
                musn = "1"
                usn = ""
            Else
                musn = ""
            End If
        Else
            If usn = "1" Then
                usn = ""
            End If
        End If
        ' Same rule for the denominator row.
        If mssn = "1" Then
            If ssn = "1" Then
                mssn = "1"
                ssn = ""
            Else
                mssn = ""
            End If
        Else
            If ssn = "1" Then
                ssn = ""
            End If
        End If
        Dim itox As Integer
        Dim bsaisyo As String
        Dim siita As Integer
        ' bsaisyo holds the longer row's text; only its length is used, for the bar and the
        ' returned width.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            bsaisyo = usn + musn
        Else
            bsaisyo = ssn + mssn
        End If
        siita = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            ' No radicand left, so the bare number is centred across the row width: a longest row
            ' of 2 characters and musn "5" give (54 + 63 − 27)/2 = 45.
            If usn = "" Then
                itox = (27 * bsaisyo.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itox, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
                gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, musn.Length * 27 + 38, 1)
                gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)
            End If
            If ssn = "" Then
                itox = (27 * bsaisyo.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itox, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, siita, 55)
                gb.DrawString("√", fnbig, Brushes.Black, siita + mssn.Length * 27, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + siita + mssn.Length * 27, 56)
                gb.DrawLine(rutopen, 38 + siita + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + siita + mssn.Length * 27, 60)
            End If
        Else
            If usn = "" Then
                itox = (27 * bsaisyo.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, itox, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, siita, 0)
                gb.DrawString("√", fnbig, Brushes.Black, siita + musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + siita + musn.Length * 27, 1)
                gb.DrawLine(rutopen, 38 + siita + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + siita + musn.Length * 27, 5)

            End If
            If ssn = "" Then
                itox = (27 * bsaisyo.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, itox, 55)

            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
                gb.DrawString("√", fnbig, Brushes.Black, mssn.Length * 27, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssn.Length * 27, 56)
                gb.DrawLine(rutopen, 38 + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + mssn.Length * 27, 60)
            End If
        End If
        ' Fraction bar at y = 53, between the rows drawn at 0 and 55.
        gb.DrawLine(rutopen, 5, 53, 27 * bsaisyo.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        ' Overwrites any centring value, so the return is always 58 px plus 27 per character of
        ' the longer row.
        itox = 38 + 27 * bsaisyo.Length + 20
        Return itox
    End Function
    ''' <summary>
    ''' Draws musn√usn over mssn, dropping a "1" coefficient. If mssn is "1", no denominator or bar
    ''' is drawn and the image is placed 25 px lower so the single row sits mid-band. An empty usn
    ''' returns 0 without drawing.
    ''' </summary>
    Public Function rutobun4(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String) As Integer
        If musn = "1" Then
            musn = ""
        End If
        Dim itox As Integer
        Dim syakei As Integer
        Dim ita As Integer
        If mssn = "1" Then
            ita = 25
        End If
        If usn = "" Then
            Return 0
        Else
            Dim bsaisyo As String
            bsaisyo = usn + musn
            ' Centres mssn by counting the √ as one more character, plus 10 px; usn "6" with no
            ' coefficient over mssn "3" gives |1 + 1 − 1|·27/2 + 10 = 23.5, stored as 24.
            syakei = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2 + 10
            gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, musn.Length * 27 + 38, 1)
            gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)
            If mssn = "1" Then

            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, syakei, 55)
                gb.DrawLine(rutopen, 5, 53, 27 * bsaisyo.Length + 20 + 38 + 2, 53)
            End If
            ggb.DrawImage(mgbb, itix, itiy + ita)
            itox = 38 + 27 * bsaisyo.Length + 15
            Return itox
        End If
    End Function
    ''' <summary>
    ''' Draws musn√(usn×ssn) over mssn×ssn, with "1" coefficients dropped; if either radicand is
    ''' empty, it returns 0 without drawing.
    ''' </summary>
    Public Function rutoyurika1(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        If musn = "1" Then
            musn = ""
        End If
        If mssn = "1" Then
            mssn = ""
        End If
        Dim itox As Integer
        Dim bsaisyo As String
        Dim syakei As Integer
        Dim ita As Integer
        Dim ita2 As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        ' Only the chosen string's length matters, for the bar and the returned width.
        If (usn.Length + musn.Length + 2) > mssn.Length Then
            bsaisyo = musn + "√×" + usn + ssn
        Else
            bsaisyo = mssn + "×" + ssn
        End If
        syakei = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        Dim kotausn As String = usn + "×" + ssn
        ' Compares the numerator width (coefficient and usn at 27 px each, plus the 38 px √) with
        ' the denominator coefficient alone; the narrower side is shifted by syakei.
        If ((usn.Length + musn.Length) * 27) + 38 >= mssn.Length * 27 Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            ita = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, ita, 0)
            gb.DrawString(kotausn, fnbig, Brushes.Black, ita + 38, 1)
            gb.DrawLine(rutopen, 38 + ita, 5, 27 * kotausn.Length + 20 + 38 + ita + 20, 5)
            ita2 = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, syakei + 10, 55)
            ' Without a coefficient the denominator is ssn alone, with no ×.
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + syakei + ita2 + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, syakei + ita2 + 10, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + syakei + ita2 + 12 + 10, 56)
            End If
        Else
            gb.DrawString(musn, fnbig, Brushes.Black, syakei, 0)
            ita = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, ita + syakei, 0)
            gb.DrawString(kotausn, fnbig, Brushes.Black, 38 + syakei + ita, 1)
            gb.DrawLine(rutopen, 38 + syakei + ita, 5, 27 * kotausn.Length + 20 + 38 + syakei + ita + 20, 5)
            ita2 = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + ita2 + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, ita2, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + ita2 + 12, 56)
            End If
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * bsaisyo.Length + 20 + 38, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        itox = 38 + 27 * bsaisyo.Length + 15
        Return itox
    End Function
    ''' <summary>
    ''' Draws (musn√usn × √ssn) over (mssn√ssn × √ssn), i.e. both rows multiplied by √ssn. "1"
    ''' coefficients are dropped, and an empty radicand returns 0.
    ''' </summary>
    Public Function rutoyurika(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        If musn = "1" Then
            musn = ""
        End If
        If mssn = "1" Then
            mssn = ""
        End If
        Dim itox As Integer
        Dim bsaisyo As String
        Dim syakei As Integer
        Dim ita As Integer
        Dim ita2 As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            bsaisyo = usn + musn + "×√" + ssn
        Else
            bsaisyo = ssn + mssn + "×√" + ssn
        End If
        syakei = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' The longer row starts at x = 0 and the other is shifted right by syakei.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            ita = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, ita, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, ita + 38, 1)
            gb.DrawLine(rutopen, 38 + ita, 5, 27 * usn.Length + 20 + 38 + ita, 5)
            ' "×√" is given 90 px before the second radicand, whose own vinculum covers ssn only.
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + ita, 0)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + ita + 90, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + ita + 90, 5, 27 * usn.Length + 8 + 38 + ita + ssn.Length * 27 + 90 + 20, 5)
            ita2 = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, syakei, 55)
            gb.DrawString("√", fnbig, Brushes.Black, syakei + ita2, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + syakei + ita2, 56)
            gb.DrawLine(rutopen, 38 + syakei + ita2, 60, 27 * ssn.Length + 20 + 38 + syakei + ita2, 60)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + syakei + ita2, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + syakei + ita2 + 90, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + syakei + ita2 + 90 + 8, 60, 27 * ssn.Length + 20 + 38 + syakei + ita2 + ssn.Length * 27 + 90 + 8, 60)
        Else
            gb.DrawString(musn, fnbig, Brushes.Black, syakei, 0)
            ita = musn.Length * 27
            gb.DrawString("√", fnbig, Brushes.Black, ita + syakei, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + syakei + ita, 1)
            gb.DrawLine(rutopen, 38 + syakei + ita, 5, 27 * usn.Length + 20 + 38 + syakei + ita, 5)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + syakei + ita, 0)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + syakei + ita + 90, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + ita + 90 + syakei, 5, 27 * usn.Length + 8 + 38 + ita + ssn.Length * 27 + 90 + syakei + 20, 5)
            ita2 = mssn.Length * 27
            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            gb.DrawString("√", fnbig, Brushes.Black, ita2, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + ita2, 56)
            gb.DrawLine(rutopen, 38 + ita2, 60, 27 * ssn.Length + 20 + 38 + ita2, 60)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + ita2, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + ita2 + 90, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + ita2 + 90, 60, 27 * ssn.Length + 20 + 38 + ita2 + ssn.Length * 27 + 90 + 8, 60)
        End If
        ' This bar and the returned width run 55 and 45 px longer than in the single-root helpers,
        ' to cover the added ×√ term.
        gb.DrawLine(rutopen, 5, 53, 27 * bsaisyo.Length + 20 + 38 + 55, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        itox = 38 + 27 * bsaisyo.Length + 20 + 45
        Return itox
    End Function

    ''' <summary>
    ''' Builds the reference card √a/√b = √(a/b) in PictureBox3. rutobun2 draws the left side at x =
    ''' 50, "=" follows at its width + 70, and rutobun starts at its width + 110. With "a" and "b"
    ''' that width is 85, so "=" lands at 155 and the right side at 195.
    ''' </summary>
    Public Sub jyouhou()
        Dim tttmp As New Bitmap(200, 100)
        Dim ttg As Graphics = Graphics.FromImage(tttmp)
        Dim suuteki As Integer
        Label6.Text = "平方根の除法"
        Label7.Text = "a>0,b>0のとき"
        ' Only a 100×100 corner is cleared; rutobun2 then copies mgbb over everything from x = 50.
        ggb.FillRectangle(Brushes.White, 0, 0, 100, 100)
        suuteki = rutobun2(50, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, suuteki + 70, 25)
        suuteki = rutobun(suuteki + 60 + 50, 0, "a", "b")
        ' rutovas is squeezed to 150×220, so its 160 px formula strip shrinks to about 88 px and
        ' fits the 100 px card.
        ttg.DrawImage(rutovas, 5, 5, 150, 220)
        ' The 5 px blue frame is sized from PictureBox3's dimensions, not from the 200×100 bitmap.
        ttg.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, 5)
        ttg.FillRectangle(Brushes.Blue, 0, 0, 5, PictureBox3.Height)
        ttg.FillRectangle(Brushes.Blue, PictureBox3.Width - 5, 5, PictureBox3.Width, 160)
        ttg.FillRectangle(Brushes.Blue, 0, PictureBox3.Height - 5, PictureBox3.Width - 5, PictureBox3.Height)
        ttg.Dispose()
        PictureBox3.Image = tttmp
        ' Wipes the card drawing from rutovas so later steps start from white.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    ''' <summary>
    ''' Counts occurrences by how much shorter ss gets when ssc is removed: "2×3×4" with "×" gives 5
    ''' − 3 = 2. A longer ssc yields occurrences times its length, and an empty ssc makes
    ''' String.Replace throw ArgumentException.
    ''' </summary>
    Public Function countchar(ss As String, ssc As String) As Integer
        Dim kotanum As String = ss.Replace(ssc, "")
        Dim num As Integer = ss.Length - kotanum.Length
        Return num
    End Function
    ''' <summary>
    ''' Estimates drawn width in pixels: 31 per ×, ÷ or full-width ＋, 18 per ASCII -, ( or ), 15 per
    ''' half-width space, 40 per full-width space, 30 per other character, plus 7. For example,
    ''' "2×(-3)" gives 2·30 + 31 + 3·18 + 7 = 152.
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
        Return mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + zenkaku * 40 + 7
    End Function
    ''' <summary>
    ''' Draws √ over sn with a small "2" inside the vinculum; fugo = -1 wraps sn as "(-sn)". siita
    ''' places the exponent and the bar end: +14 plain, −4 bracketed. For sn "3", plain, it returns
    ''' 38 + 27 + 11 + 14 = 90.
    ''' </summary>
    Public Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim itox As Integer
        If sn = "" Then Return 0
        Dim ss As String
        Dim siita As System.Object
        If fugo = -1 Then
            ss = "(-" + sn + ")"
            siita = -4
        Else
            ss = sn
            siita = 14
        End If
        g.FillRectangle(Brushes.White, 0, 0, 350, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)
        g.DrawString("2", fnsisu, Brushes.Black, 27 * ss.Length + 38 - 8 + siita, 6)
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 20 + 38 + siita, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 27 * ss.Length + 11 + siita
        Return itox

    End Function
    ''' <summary>
    ''' Draws √usn over √ssn, each with its own vinculum, and centres the shorter one; either string
    ''' empty returns 0. The width is 58 plus 27 per character of the longer, e.g. 85 for one
    ''' character.
    ''' </summary>
    Public Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim itox As Integer
        Dim bsaisyo As String
        Dim siita As Integer
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        If usn.Length > ssn.Length Then
            bsaisyo = usn
        Else
            bsaisyo = ssn
        End If
        siita = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, siita, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + siita, 56)
            gb.DrawLine(rutopen, 38 + siita, 60, 27 * ssn.Length + 20 + 38 + siita, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, siita, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + siita, 1)
            gb.DrawLine(rutopen, 38 + siita, 5, 27 * usn.Length + 20 + 38 + siita, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * bsaisyo.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        itox = 38 + 27 * bsaisyo.Length + 20
        Return itox
    End Function
    ''' <summary>
    ''' One row: √ then ssn, a small "2" after it when sisu &gt; 1 (siita gives 22 px of room), then
    ''' "×nsn", all under one bar. An empty ssn returns 0.
    ''' </summary>
    Public Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim itox As Integer
        Dim ss As String
        Dim siita As Integer
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            siita = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            siita = 0
        End If
        ' An empty nsn draws nothing after ssn and sets siita to −10 whatever sisu is, which
        ' shortens both the bar and the returned width.
        If nsn = "" Then

            ss = ""
            siita = -10
        Else
            ss = "×" + nsn
        End If
        g.DrawString(ss, fnbig, Brushes.Black, 27 * ssn.Length + 38 + siita, 0)
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 82 + siita + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 27 * ss.Length + 34 + siita + 27 * ssn.Length
        Return itox
    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn), with a small "2" after it when sisu &gt; 1; either part empty returns 0.
    ''' </summary>
    Public Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim itox As Integer
        Dim siita As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim ss As String = nsn + "×" + ssn
        Dim kotassn As String = ss.Replace("(", "")
        kotassn = kotassn.Replace(")", "")
        ' Each bracket shortens the bar and the returned width by 10 px: "(-3)×2" has two, so 20.
        Dim kakukkonum As Integer = (ss.Length - kotassn.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)

        If sisu > 1 Then
            siita = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ss.Length + 20 + 38 + 7 + siita, 6)
        Else
            siita = 0
        End If
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 20 + 38 + 18 + 10 + siita - kakukkonum, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 27 * ss.Length + 10 + 18 + 10 + siita - kakukkonum
        Return itox
    End Function
    ''' <summary>
    ''' Four factors under one root, at 26 px per character, with the same 10 px allowance per
    ''' bracket.
    ''' </summary>
    Public Function ruto4(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String, sn4 As String) As Integer
        Dim itox As Integer
        Dim ss As String
        Dim kotassn As String
        Dim kakukko As System.Object
        If sn1 = "" Or sn2 = "" Or sn3 = "" Or sn4 = "" Then
            Return 0
        End If
        ss = sn1 + "×" + sn2 + "×" + sn3 + "×" + sn4
        kotassn = ss.Replace("(", "")
        kotassn = kotassn.Replace(")", "")
        kakukko = (ss.Length - kotassn.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 26 * ss.Length + 120 + 27 - kakukko, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 26 * ss.Length + 120 + 5 + 27 - kakukko
        Return itox
    End Function
    ''' <summary>
    ''' Three factors under one root with no bracket allowance; it returns 98 plus 27 per character
    ''' of the joined string.
    ''' </summary>
    Public Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer
        Dim itox As Integer
        Dim ss As String
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then
            Return 0
        End If
        ss = sn1 + "×" + sn2 + "×" + sn3
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ss, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * ss.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 27 * ss.Length + 10 + 28 + 22
        Return itox
    End Function
    ''' <summary>
    ''' Single radicand; it returns 48 plus 27 per character, e.g. 102 for "12".
    ''' </summary>
    Public Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        Dim itox As Integer
        If sn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        itox = 38 + 27 * sn.Length + 10
        Return itox
    End Function
    ''' <summary>
    ''' Draws (√sn) or, when fugoa is -1, (−√sn), with sisu as a small exponent after ")" when above
    ''' 1. The minus adds 30 px to every later position.
    ''' </summary>
    Public Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        Dim itox As Integer
        Dim buhin As Integer
        If sn = "" Then Return 0

        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            buhin = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            buhin = 0
        End If

        g.DrawString(sn, fnbig, Brushes.Black, 38 + 15 + buhin, 0)
        g.DrawLine(rutopen, 38 + 20 + buhin, 5, 27 * sn.Length + 38 + 35 + buhin, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + buhin, 0)
        If sisu > 1 Then
            ' sisu is an Integer passed where DrawString expects a String, and VB converts it
            ' implicitly.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + buhin, 0)
            itox = 38 + 27 * sn.Length + 65 + buhin
        Else
            itox = 38 + 27 * sn.Length + 45 + buhin
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        Return itox
    End Function
    ''' <summary>
    ''' Draws √(usn/ssn), one root over the whole fraction, with the shorter string centred; if both
    ''' are empty it returns 0.
    ''' </summary>
    Public Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim itox As Integer
        Dim bsaisyo As String
        Dim syakei As Integer
        If usn.Length > ssn.Length Then
            bsaisyo = usn
        Else
            bsaisyo = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        Else
            ' mgaa is filled white and given a one-row √. Stretching it to 550×160 makes a √ twice
            ' as tall that spans both rows, and also whitens all of mgbb, so gb needs no separate
            ' clear.
            g.FillRectangle(Brushes.White, 0, 0, 550, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gb.DrawImage(mgaa, 0, 0, 550, 160)
            ' Blanks a 45×20 patch at x = 38 along the top of the stretched image before the
            ' vinculum is drawn.
            gb.FillRectangle(Brushes.White, 38, 0, 45, 20)

            ' Vinculum at y = 5 over both rows, fraction bar at y = 54.
            gb.DrawLine(rutopen, 35, 5, 27 * bsaisyo.Length + 20 + 38, 5)
            gb.DrawLine(rutopen, 40, 54, 27 * bsaisyo.Length + 20 + 35, 54)

            syakei = Math.Abs(usn.Length - ssn.Length) * 27 / 2
            If usn.Length > ssn.Length Then
                gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + syakei, 50)
            Else
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + syakei, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
            End If
            ggb.DrawImage(mgbb, itix, itiy)
            itox = 38 + 27 * bsaisyo.Length + 15
            Return itox
        End If
    End Function
    ''' <summary>
    ''' Parenthesised root fraction, optionally negated, with an exponent when sisu &gt; 1. Like
    ''' rutobun, it draws brackets and √ in one row on mgaa, which the stretch below makes two rows
    ''' tall.
    ''' </summary>
    Public Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim itox As Integer
        Dim bsaisyo As String
        Dim syakei As Integer
        Dim buhin As Integer
        If usn.Length > ssn.Length Then
            bsaisyo = usn
        Else
            bsaisyo = ssn
        End If
        If ssn = "" And usn = "" Then
            Return 0
        Else
            g.FillRectangle(Brushes.White, 0, 0, 550, 80)
            ' buhin shifts everything after the opening bracket: +30 leaves room for the minus, −2
            ' tightens the positive form.
            If fugoa = -1 Then
                g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
                buhin = 30
            Else
                g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
                buhin = -2
            End If

            ' Position of the closing bracket; with one-character rows and a positive sign it is
            ' 38 + 27 + 37 − 2 = 100.
            itox = 38 + 27 * bsaisyo.Length + 17 + 20 + buhin
            g.DrawString(")", fnbig, Brushes.Black, itox, 0)
            gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' All 550 px of mgbb are refreshed from mgaa here, doubled in height only.
            gb.DrawImage(mgaa, 0, 0, 550, 160)
            If fugoa = -1 Then
                ' Drawn after the stretch, so the minus keeps normal height and sits in the gap
                ' left by the two spaces in "(  √".
                gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
            End If
            gb.FillRectangle(Brushes.White, 56 + buhin, 0, 45, 20)

            gb.DrawLine(rutopen, 53 + buhin, 5, 27 * bsaisyo.Length + 78 + buhin, 5)
            gb.DrawLine(rutopen, 60 + buhin, 54, 27 * bsaisyo.Length + 75 + buhin, 54)

            syakei = Math.Abs(usn.Length - ssn.Length) * 27 / 2
            If usn.Length > ssn.Length Then
                gb.DrawString(usn, fnbig, Brushes.Black, 58 + buhin, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 58 + syakei + buhin, 50)
            Else
                gb.DrawString(usn, fnbig, Brushes.Black, 58 + syakei + buhin, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 58 + buhin, 50)
            End If
            ' The returned width replaces the bracket position computed earlier, with 7 px more
            ' when an exponent is drawn.
            If sisu > 1 Then
                gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * bsaisyo.Length + 55 + buhin, 0)
                itox = 38 + 27 * bsaisyo.Length + 60 + buhin
            Else
                itox = 38 + 27 * bsaisyo.Length + 53 + buhin
            End If
            ggb.DrawImage(mgbb, itix, itiy)
            Return itox
        End If
    End Function

    ''' <summary>
    ''' Clicking the reference card opens Form17.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Form17.Show()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form64.Show()
    End Sub
End Class
