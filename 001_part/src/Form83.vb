' Draws the steps that simplify a fraction of square roots as pictures, using values read from
' Form81's fields. Each drawing helper paints into one of two scratch strips: mgaa holds one line
' and mgbb holds two lines for a fraction. The helper then copies that strip onto the staging
' sheet rutovas at (itix, itiy) and returns the pixel width it used, so a caller can place the
' next piece to its right. Button1_Click shrinks the staging sheet row by row into canvas. Load
' builds a reference card through jyouhou. All of these Graphics objects are form-level and
' shared, so each helper whitens its own strip first, and callers whiten rutovas between rows.
Imports System.Drawing.Drawing2D
Public Class Form83
    ''' <summary>
    ''' Final composed picture for PictureBox1. Button1_Click stacks scaled copies of rutovas into
    ''' it and never clears it, so each click paints over the output of earlier clicks.
    ''' </summary>
    Public canvas As New Bitmap(490, 400)
    Public gg As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Staging sheet that every helper copies its strip onto. Callers whiten only the band they are
    ''' about to reuse.
    ''' </summary>
    Dim rutovas As New Bitmap(550, 400)
    Dim ggb As Graphics = Graphics.FromImage(rutovas)
    ''' <summary>
    ''' One-line scratch strip, 80 pixels tall. ruto, ruto3, ruto4, rutosoto, rutosoto2, rutonaka2,
    ''' rutokakko, rutobun and rutobunkakko draw here.
    ''' </summary>
    Dim mgaa As Bitmap = New Bitmap(550, 80)
    Dim g As Graphics = Graphics.FromImage(mgaa)
    ''' <summary>
    ''' Two-line scratch strip, 160 pixels tall, for fractions. The numerator sits near y=0, the
    ''' denominator near y=55, and the bar at y=53 or 54.
    ''' </summary>
    Dim mgbb As Bitmap = New Bitmap(550, 160)
    Dim gb As Graphics = Graphics.FromImage(mgbb)
    ''' <summary>
    ''' Receives the stretched copy of Form81's picture shown in PictureBox2.
    ''' </summary>
    Dim img13 As Bitmap = New Bitmap(214, 57)
    Dim g13 As Graphics = Graphics.FromImage(img13)
    ''' <summary>
    ''' Every helper's offsets treat each character in this 40-point font as 27 pixels wide and a
    ''' root sign as 38 pixels wide. Changing this font means revising all of those constants.
    ''' </summary>
    Dim fnbig As New Font("ＭＳ Ｐゴシック", 40)
    Dim fnsisu As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' The 4-pixel pen used for every overline and fraction bar.
    ''' </summary>
    Dim rutopen As Pen = New Pen(Color.Black, 4)
    Dim fnt As Font = New Font("ＭＳ Ｐゴシック", 40)
    Dim fnt2 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fnt3 As Font = New Font("ＭＳ Ｐゴシック", 18)
    Dim sosu(26) As Integer
    Dim rnd As New Random()
    Dim fatai As Integer
    Private Sub Form83_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Draws a copy of Form81's picture stretched to 300×60 into the 214×57 img13, so its right
        ' and bottom edges fall outside the bitmap. The copy is then disposed, because img13 keeps
        ' the drawn pixels.
        Dim img13a As New Bitmap(Form81.PictureBox1.Image)
        g13.InterpolationMode = InterpolationMode.HighQualityBicubic
        g13.DrawImage(img13a, 0, 0, 300, 60)
        img13a.Dispose()
        PictureBox2.Image = img13
        ' These labels start blank. Button1_Click later writes the "=" signs between rows.
        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label7.Text = ""
        ' jyouhou also draws on rutovas and whitens part of it when done, so it must run before
        ' any row is drawn.
        jyouhou()
    End Sub

    ''' <summary>
    ''' Draws up to four rows: the original fraction, then either the finished plain fraction or
    ''' three simplification steps. Each row is built at the top of rutovas and copied 80 canvas
    ''' rows lower than the previous one.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim fa1, fa2, ba1, ba2 As Integer
        Dim f1, f3, b1, b3 As String
        Dim soto, naka As Integer
        Dim kota1st, kota2st, kota As String
        ' f3 comes from Form81.f2 and b3 from Form81.b2. The numerator therefore uses f1 as
        ' coefficient and f3 as radicand, and the denominator uses b1 and b3.
        fa1 = Form81.fa1
        fa2 = Form81.fa2
        ba1 = Form81.ba1
        ba2 = Form81.ba2
        f1 = Form81.f1
        f3 = Form81.f2
        b1 = Form81.b1
        b3 = Form81.b2
        kota2st = Form81.kota2st
        kota1st = Form81.kota1st
        soto = Form81.soto
        naka = Form81.naka
        kota = Form81.kotasoto
        ' The 1000-pixel width is clipped to the 550-pixel sheet. Only the top 160 rows are
        ' whitened, which is the height of one mgbb strip.
        ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
        rutobun3(0, 15, f1, b1, f3, b3)
        ' Scaling 550×400 into 350×250 shrinks the sheet by about 0.64 across and 0.625 down, so a
        ' 160-row strip takes about 100 canvas rows.
        gg.DrawImage(rutovas, 0, 0, 350, 250)
        Label1.Text = "="
        ' When ba2 equals fa2, a single row shows the plain fraction kota1st over kota2st.
        ' Otherwise three step rows follow.
        If ba2 = fa2 Then
            bun(0, 0, kota1st, kota2st)
            gg.DrawImage(rutovas, 0, 80, 350, 250)
        Else
            ' Second row: numerator and denominator are each multiplied by √b3, with coefficients
            ' "1" hidden.
            rutoyurika(0, 0, f1, b1, f3, b3)
            gg.DrawImage(rutovas, 0, 80, 350, 250)
            Label2.Text = "="
            ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
            rutoyurika1(0, 0, f1, b1, f3, b3)
            ' This row and the next are scaled to width 320 instead of 350, so they come out
            ' slightly narrower.
            gg.DrawImage(rutovas, 0, 160, 320, 250)
            Label3.Text = "="
            ggb.FillRectangle(Brushes.White, 0, 0, 1000, 160)
            ' Last row: kota is the coefficient and naka the radicand over kota2st. When kota2st
            ' is "1", no denominator or bar is drawn.
            rutobun4(0, 0, kota, kota2st, naka.ToString)
            gg.DrawImage(rutovas, 0, 240, 320, 250)
        End If
        PictureBox1.Image = canvas

    End Sub
    ''' <summary>
    ''' Draws usn over ssn as a plain fraction with no roots, and returns the width used. The ssn =
    ''' "1" case returns 0, because dx2 is never set there.
    ''' </summary>
    Function bun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim dx0, dx2 As Integer
        Dim maxn As String
        If usn.Length > ssn.Length Then
            maxn = usn
        Else
            maxn = ssn
        End If
        ' Returns only when both are empty. If only one is empty, the other is still drawn over a
        ' bar.
        If ssn = "" And usn = "" Then Return 0
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        ' A denominator of "1" is dropped, and the numerator is drawn alone at y=25 so it sits
        ' level with the bar.
        If ssn = "1" Then
            gb.DrawString(usn, fnbig, Brushes.Black, 0, 25)
            ggb.DrawImage(mgbb, itix, itiy)
        Else
            gb.DrawLine(rutopen, 0, 54, 27 * maxn.Length + 35, 54)
            ' Centres the shorter text. For "12" over "5", dx0 = 1*27/2 = 13.5, which the Integer
            ' conversion rounds to even as 14. A difference of 3 gives 40.5, which rounds to 40.
            dx0 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
            If usn.Length > ssn.Length Then
                gb.DrawString(usn, fnbig, Brushes.Black, 10, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 10 + dx0, 50)
            Else
                gb.DrawString(usn, fnbig, Brushes.Black, 10 + dx0, 3)
                gb.DrawString(ssn, fnbig, Brushes.Black, 10, 50)
            End If
            ggb.DrawImage(mgbb, itix, itiy)
            ' Width of the longer text plus margins. For "12" over "5" this is 38+54+15 = 107.
            dx2 = 38 + 27 * maxn.Length + 15
        End If
        Return dx2
    End Function

    ''' <summary>
    ''' Draws (musn√usn)/(mssn√ssn), where musn and mssn are coefficients and usn and ssn radicands,
    ''' and returns the width used.
    ''' </summary>
    Function rutobun3(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        Dim dx0, dx2 As Integer
        Dim maxn As String
        ' A "1" is hidden: a radicand of "1" drops the root, and a coefficient of "1" is dropped
        ' unless its radicand is also "1", in which case only "1" remains. The denominator follows
        ' the same rule.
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
        ' The side with more characters sets the bar length and is drawn from x=0. The other side
        ' is shifted right by dx0.
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            maxn = usn + musn
        Else
            maxn = ssn + mssn
        End If
        ' For "2","3" over "1","5", the denominator becomes √5 and dx0 = 13.5, rounded to 14.
        dx0 = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            ' A side with no root shows its coefficient alone, centred across the full bar width.
            If usn = "" Then
                dx2 = (27 * maxn.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, dx2, 0)
            Else
                ' Coefficient, then the root sign at 27 pixels per coefficient character, then the
                ' radicand 38 pixels later. The overline runs from the radicand's start to 20
                ' pixels past its end.
                gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
                gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, musn.Length * 27 + 38, 1)
                gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)
            End If
            If ssn = "" Then
                dx2 = (27 * maxn.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, dx2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, dx0, 55)
                gb.DrawString("√", fnbig, Brushes.Black, dx0 + mssn.Length * 27, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0 + mssn.Length * 27, 56)
                gb.DrawLine(rutopen, 38 + dx0 + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + dx0 + mssn.Length * 27, 60)
            End If
        Else
            If usn = "" Then
                dx2 = (27 * maxn.Length + 20 + 38 + 5 - 27 * musn.Length) / 2
                gb.DrawString(musn, fnbig, Brushes.Black, dx2, 0)
            Else
                gb.DrawString(musn, fnbig, Brushes.Black, dx0, 0)
                gb.DrawString("√", fnbig, Brushes.Black, dx0 + musn.Length * 27, 0)
                gb.DrawString(usn, fnbig, Brushes.Black, 38 + dx0 + musn.Length * 27, 1)
                gb.DrawLine(rutopen, 38 + dx0 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + dx0 + musn.Length * 27, 5)
            End If
            If ssn = "" Then
                dx2 = (27 * maxn.Length + 20 + 38 + 5 - 27 * mssn.Length) / 2
                gb.DrawString(mssn, fnbig, Brushes.Black, dx2, 55)
            Else
                gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
                gb.DrawString("√", fnbig, Brushes.Black, mssn.Length * 27, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + mssn.Length * 27, 56)
                gb.DrawLine(rutopen, 38 + mssn.Length * 27, 60, 27 * ssn.Length + 20 + 38 + mssn.Length * 27, 60)
            End If
        End If
        ' The bar spans 5 to 27*maxLen+68. For "2√3" over "√5" that is 5 to 122.
        gb.DrawLine(rutopen, 5, 53, 27 * maxn.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        ' For "2√3" over "√5" the return is 38+54+20 = 112.
        dx2 = 38 + 27 * maxn.Length + 20

        Return dx2
    End Function
    ''' <summary>
    ''' Draws musn√usn over a plain mssn. A coefficient of "1" is hidden, and a denominator of "1"
    ''' drops the denominator and bar entirely.
    ''' </summary>
    Function rutobun4(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String) As Integer
        Dim dx0, dx2, dy As Integer
        Dim maxn As String
        If musn = "1" Then
            musn = ""
        End If
        ' With no denominator, the strip is moved 25 pixels down so the lone numerator sits lower
        ' on its row. Otherwise dy stays 0.
        If mssn = "1" Then
            dy = 25
        Else

        End If

        ' Checked after the coefficient is cleared, so an empty radicand returns 0 even when a
        ' coefficient was given.
        If usn = "" Then
            Return 0
        End If
        maxn = usn + musn
        ' Counts the root sign as one character when centring. For "2","15" over "5":
        ' |2+1+1-1|*27/2+10 = 50.5, rounded to even as 50.
        dx0 = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2 + 10

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
        gb.DrawString("√", fnbig, Brushes.Black, musn.Length * 27, 0)
        gb.DrawString(usn, fnbig, Brushes.Black, musn.Length * 27 + 38, 1)
        gb.DrawLine(rutopen, 38 + musn.Length * 27, 5, 27 * usn.Length + 20 + 38 + musn.Length * 27, 5)
        If mssn = "1" Then
        Else
            gb.DrawString(mssn, fnbig, Brushes.Black, dx0, 55)
            gb.DrawLine(rutopen, 5, 53, 27 * maxn.Length + 20 + 38 + 2, 53)
        End If

        ggb.DrawImage(mgbb, itix, itiy + dy)
        ' Only the numerator sets the width. For "2√15" this is 38+81+15 = 134.
        dx2 = 38 + 27 * maxn.Length + 15

        Return dx2
    End Function
    ''' <summary>
    ''' Draws musn√(usn×ssn) over mssn×ssn, with coefficients "1" hidden. It returns 0 when either
    ''' radicand is empty.
    ''' </summary>
    Function rutoyurika1(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        Dim dx0, dx2, dx4, dx5 As Integer
        Dim maxn As String
        If musn = "1" Then
            musn = ""
        End If
        If mssn = "1" Then
            mssn = ""
        End If
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        ' Picks the text whose length sets the bar. The "√×" characters are counted in the
        ' numerator's text so its length matches what is drawn.
        If usn.Length + musn.Length + 2 > mssn.Length Then
            maxn = musn + "√" + "×" + usn + ssn
        Else
            maxn = mssn + "×" + ssn
        End If

        dx0 = Math.Abs(usn.Length + musn.Length + 1 - mssn.Length) * 27 / 2
        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        Dim usnmm As String
        usnmm = usn + "×" + ssn


        ' Compares pixel widths. The wider side starts at x=0 and the other is shifted by dx0.
        If (usn.Length + musn.Length) * 27 + 38 >= mssn.Length * 27 Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            dx4 = 27 * musn.Length
            gb.DrawString("√", fnbig, Brushes.Black, dx4, 0)
            gb.DrawString(usnmm, fnbig, Brushes.Black, dx4 + 38, 1)
            gb.DrawLine(rutopen, 38 + dx4, 5, 27 * usnmm.Length + 20 + 38 + dx4 + 20, 5)
            dx5 = 27 * mssn.Length
            gb.DrawString(mssn, fnbig, Brushes.Black, dx0 + 10, 55)
            ' With no denominator coefficient, only ssn is drawn, without a "×". For "2","3" over
            ' "","5": dx0 = 40, so ssn lands at 80 and the bar spans 5 to 193.
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0 + dx5 + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, dx0 + dx5 + 10, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0 + dx5 + 12 + 10, 56)
            End If
        Else
            gb.DrawString(musn, fnbig, Brushes.Black, dx0, 0)
            dx4 = 27 * musn.Length
            gb.DrawString("√", fnbig, Brushes.Black, dx4 + dx0, 0)
            gb.DrawString(usnmm, fnbig, Brushes.Black, 38 + dx0 + dx4, 1)
            gb.DrawLine(rutopen, 38 + dx0 + dx4, 5, 27 * usnmm.Length + 20 + 38 + dx0 + dx4 + 20, 5)
            dx5 = 27 * mssn.Length
            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            If mssn = "" Then
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx5 + 2, 56)
            Else
                gb.DrawString("×", fnbig, Brushes.Black, dx5, 55)
                gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx5 + 12, 56)
            End If
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * maxn.Length + 20 + 38, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        ' For the "2√(3×5)" example this returns 38+135+15 = 188.
        dx2 = 38 + 27 * maxn.Length + 15

        Return dx2
    End Function
    ''' <summary>
    ''' Draws (musn√usn×√ssn)/(mssn√ssn×√ssn), the multiply-by-√ssn step. Coefficients "1" are
    ''' hidden, and an empty radicand returns 0.
    ''' </summary>
    Function rutoyurika(itix As Integer, itiy As Integer, musn As String, mssn As String, usn As String, ssn As String) As Integer
        Dim dx0, dx2, dx4, dx5 As Integer
        Dim maxn As String
        If musn = "1" Then
            musn = ""
        End If
        If mssn = "1" Then
            mssn = ""
        End If
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            maxn = usn + musn + "×" + "√" + ssn
        Else
            maxn = ssn + mssn + "×" + "√" + ssn
        End If
        ' For "2√3" over "√5", dx0 = 13.5, rounded to 14, so the denominator starts at 14.
        dx0 = Math.Abs(usn.Length + musn.Length - ssn.Length - mssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length + musn.Length > ssn.Length + mssn.Length Then
            gb.DrawString(musn, fnbig, Brushes.Black, 0, 0)
            dx4 = 27 * musn.Length
            gb.DrawString("√", fnbig, Brushes.Black, dx4, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, dx4 + 38, 1)
            gb.DrawLine(rutopen, 38 + dx4, 5, 27 * usn.Length + 20 + 38 + dx4, 5)
            ' "×√" is placed 8 pixels after the first overline ends, and the repeated radicand 90
            ' pixels after that.
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + dx4, 0)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + dx4 + 90, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + dx4 + 90, 5, 27 * usn.Length + 8 + 38 + dx4 + ssn.Length * 27 + 90 + 20, 5)
            dx5 = 27 * mssn.Length
            gb.DrawString(mssn, fnbig, Brushes.Black, dx0, 55)
            gb.DrawString("√", fnbig, Brushes.Black, dx0 + dx5, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0 + dx5, 56)
            gb.DrawLine(rutopen, 38 + dx0 + dx5, 60, 27 * ssn.Length + 20 + 38 + dx0 + dx5, 60)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + dx0 + dx5, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + dx0 + dx5 + 90, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + dx0 + dx5 + 90 + 8, 60, 27 * ssn.Length + 20 + 38 + dx0 + dx5 + ssn.Length * 27 + 90 + 8, 60)
        Else
            gb.DrawString(musn, fnbig, Brushes.Black, dx0, 0)
            dx4 = 27 * musn.Length
            gb.DrawString("√", fnbig, Brushes.Black, dx4 + dx0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + dx0 + dx4, 1)
            gb.DrawLine(rutopen, 38 + dx0 + dx4, 5, 27 * usn.Length + 20 + 38 + dx0 + dx4, 5)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + dx0 + dx4, 0)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * usn.Length + 8 + 38 + dx0 + dx4 + 90, 1)
            gb.DrawLine(rutopen, 27 * usn.Length + 8 + 38 + dx4 + 90 + dx0, 5, 27 * usn.Length + 8 + 38 + dx4 + ssn.Length * 27 + 90 + dx0 + 20, 5)
            dx5 = 27 * mssn.Length
            gb.DrawString(mssn, fnbig, Brushes.Black, 0, 55)
            gb.DrawString("√", fnbig, Brushes.Black, dx5, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx5, 56)
            gb.DrawLine(rutopen, 38 + dx5, 60, 27 * ssn.Length + 20 + 38 + dx5, 60)
            gb.DrawString("×√", fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + dx5, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 27 * ssn.Length + 8 + 38 + dx5 + 90, 56)
            gb.DrawLine(rutopen, 27 * ssn.Length + 20 + 38 + dx5 + 90, 60, 27 * ssn.Length + 20 + 38 + dx5 + ssn.Length * 27 + 90 + 8, 60)
        End If
        ' The bar adds 55 pixels beyond the usual span to cover the extra "×√" text. For the
        ' example above it spans 5 to 248.
        gb.DrawLine(rutopen, 5, 53, 27 * maxn.Length + 20 + 38 + 55, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        ' For the "2√3" example this returns 38+135+65 = 238.
        dx2 = 38 + 27 * maxn.Length + 20 + 45
        Return dx2
    End Function
    ''' <summary>
    ''' Builds the reference card in PictureBox3: √a over √b equals a over b under one root, framed
    ''' in blue.
    ''' </summary>
    Sub jyouhou()
        Dim img10 As New Bitmap(200, 100)
        Dim g10 As Graphics = Graphics.FromImage(img10)
        Dim ix As Integer
        Label6.Text = "平方根の除法"
        Label7.Text = "a>0,b>0のとき"
        ggb.FillRectangle(Brushes.White, 0, 0, 100, 100)
        ' rutobun2 returns the first fraction's width, so "=" and the second fraction are placed
        ' from it.
        ix = rutobun2(50, 0, "a", "b")
        ggb.DrawString("=", fnbig, Brushes.Black, ix + 70, 25)
        rutobun(ix + 60 + 50, 0, "a", "b")
        ' The whole 550×400 sheet is squeezed into 150×220, so the card is compressed far more
        ' across than down.
        g10.DrawImage(rutovas, 5, 5, 150, 220)
        ' The 5-pixel blue frame is sized from PictureBox3's dimensions, not img10's.
        g10.FillRectangle(Brushes.Blue, 0, 0, PictureBox3.Width, 5)
        g10.FillRectangle(Brushes.Blue, 0, 0, 5, PictureBox3.Height)
        g10.FillRectangle(Brushes.Blue, PictureBox3.Width - 5, 5, PictureBox3.Width, 160)
        g10.FillRectangle(Brushes.Blue, 0, PictureBox3.Height - 5, PictureBox3.Width - 5, PictureBox3.Height)
        g10.Dispose()
        PictureBox3.Image = img10
        ' Whitens the band the card used, so the staging sheet starts blank for Button1_Click.
        ggb.FillRectangle(Brushes.White, 0, 0, 450, 100)
    End Sub
    ''' <summary>
    ''' Counts occurrences by removing them and comparing lengths. "1×2×3" with "×" gives 5-3 = 2. A
    ''' multi-character ssc yields the occurrence count times its length. String.Replace throws on
    ''' an empty ssc.
    ''' </summary>
    Function countchar(ss As String, ssc As String) As Integer
        Dim ss2 As String
        ss2 = ss.Replace(ssc, "")
        Return ss.Length - ss2.Length
    End Function
    ''' <summary>
    ''' Estimates a drawn width in pixels for an expression. ×, ÷ and full-width plus count 31 each;
    ''' "-" and parentheses 18; half-width spaces 15; full-width spaces 40; every other character
    ''' 30; plus 7 overall.
    ''' </summary>
    Function dotsu(sss As String) As Integer
        Dim mozisu, waru, kakeru, minus, kakko1, plus As Integer
        Dim enzan, kigou, hankaku, kakko As Integer
        kakeru = countchar(sss, "×")
        waru = countchar(sss, "÷")
        plus = countchar(sss, "＋")
        enzan = kakeru + waru + plus
        minus = countchar(sss, "-")
        kakko1 = countchar(sss, "(")
        kakko = kakko1
        kakko += countchar(sss, ")")
        kigou = kakko + minus
        hankaku = countchar(sss, " ")
        mozisu = sss.Length - enzan - kigou - hankaku - countchar(sss, "　")
        ' For "(-2)×3": one operator, three signs, two other characters. The result is 60+31+54+7
        ' = 152.
        dotsu = mozisu * 30 + enzan * 31 + kigou * 18 + hankaku * 15 + countchar(sss, "　") * 40 + 7

    End Function
    ''' <summary>
    ''' Draws √(sn²), or √((-sn)²) when fugo is -1, and returns the width, or 0 for an empty sn. For
    ''' "3" the return is 90. For "3" with fugo -1 it is 153, because "(-3)" is four characters and
    ''' dd is -4.
    ''' </summary>
    Function rutonaka2(itix As Integer, itiy As Integer, fugo As Integer, sn As String) As Integer
        Dim dx2 As Integer
        If sn = "" Then
            rutonaka2 = 0
        Else
            Dim sn1 As String
            ' dd is an Object, so the arithmetic below uses late binding. Its values are -4 or 14.
            Dim dd As Object
            If fugo = -1 Then
                sn1 = "(-" + sn + ")"
                dd = -4
            Else
                sn1 = sn
                dd = 14
            End If
            g.FillRectangle(Brushes.White, 0, 0, 350, 80)
            g.DrawString("√", fnbig, Brushes.Black, 0, 0)
            g.DrawString(sn1, fnbig, Brushes.Black, 38, 0)
            g.DrawString("2", fnsisu, Brushes.Black, 27 * sn1.Length + 38 - 8 + dd, 6)
            g.DrawLine(rutopen, 38, 5, 27 * sn1.Length + 20 + 38 + dd, 5)
            ggb.DrawImage(mgaa, itix, itiy)
            dx2 = 38 + 27 * sn1.Length + 11 + dd
            rutonaka2 = dx2

        End If

    End Function
    ''' <summary>
    ''' Draws √usn over √ssn, each with its own root sign and overline. It returns 0 if either is
    ''' empty, otherwise 38+27*maxLen+20.
    ''' </summary>
    Function rutobun2(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim dx0, dx2 As Integer
        Dim maxn As String
        If usn = "" Or ssn = "" Then
            Return 0
        End If
        If usn.Length > ssn.Length Then
            maxn = usn
        Else
            maxn = ssn
        End If
        ' Shifts the shorter root right by half the length difference, so both roots are centred
        ' over the bar.
        dx0 = Math.Abs(usn.Length - ssn.Length) * 27 / 2

        gb.FillRectangle(Brushes.White, 0, 0, 350, 160)
        If usn.Length > ssn.Length Then
            gb.DrawString("√", fnbig, Brushes.Black, 0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 1)
            gb.DrawLine(rutopen, 38, 5, 27 * usn.Length + 20 + 38, 5)
            gb.DrawString("√", fnbig, Brushes.Black, dx0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0, 56)
            gb.DrawLine(rutopen, 38 + dx0, 60, 27 * ssn.Length + 20 + 38 + dx0, 60)
        Else
            gb.DrawString("√", fnbig, Brushes.Black, dx0, 0)
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + dx0, 1)
            gb.DrawLine(rutopen, 38 + dx0, 5, 27 * usn.Length + 20 + 38 + dx0, 5)
            gb.DrawString("√", fnbig, Brushes.Black, 0, 55)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 56)
            gb.DrawLine(rutopen, 38, 60, 27 * ssn.Length + 20 + 38, 60)
        End If
        gb.DrawLine(rutopen, 5, 53, 27 * maxn.Length + 20 + 38 + 10, 53)
        ggb.DrawImage(mgbb, itix, itiy)
        dx2 = 38 + 27 * maxn.Length + 20
        Return dx2
    End Function
    ''' <summary>
    ''' Draws √ssn with an optional "2" exponent when sisu exceeds 1, then "×nsn" under the same
    ''' overline. It returns 0 for an empty ssn.
    ''' </summary>
    Function rutosoto(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim dy As Integer
        If ssn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(ssn, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            dy = 22
            g.DrawString("2", fnsisu, Brushes.Black, 27 * ssn.Length + 38 + 7, 6)
        Else
            dy = 0
        End If
        Dim soto As String
        ' An empty nsn sets dy to -10 even when the exponent was drawn, which pulls the overline
        ' end in. For "3", sisu 2, "5", dy is 22: the overline spans 38 to 185 and the return is
        ' 175.
        If nsn = "" Then
            soto = ""
            dy = -10
        Else
            soto = "×" + nsn
        End If
        g.DrawString(soto, fnbig, Brushes.Black, 27 * ssn.Length + 38 + dy, 0)
        g.DrawLine(rutopen, 38, 5, 27 * soto.Length + 82 + dy + 27 * ssn.Length, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        rutosoto = 38 + 27 * soto.Length + 34 + dy + 27 * ssn.Length
    End Function
    ''' <summary>
    ''' Draws √(nsn×ssn), with the exponent moved 7 pixels when sisu exceeds 1. It returns 0 if
    ''' either is empty.
    ''' </summary>
    Function rutosoto2(itix As Integer, itiy As Integer, nsn As String, ssn As String, sisu As Integer) As Integer
        Dim dy, dz As Integer
        If nsn = "" Or ssn = "" Then
            Return 0
        End If
        Dim soto As String
        soto = nsn + "×" + ssn
        Dim sott As String
        sott = soto.Replace("(", "")
        sott = sott.Replace(")", "")
        ' Parentheses are narrower than 27 pixels, so 10 is taken off per parenthesis. For "(-2)"
        ' and "3", dz = 20 and the return is 38+162+38-20 = 218.
        dz = (soto.Length - sott.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(soto, fnbig, Brushes.Black, 38, 0)
        If sisu > 1 Then
            dy = 7
            g.DrawString("2", fnsisu, Brushes.Black, 27 * soto.Length + 20 + 38 + 7 + dy, 6)
        Else
            dy = 0
        End If

        g.DrawLine(rutopen, 38, 5, 27 * soto.Length + 20 + 38 + 28 + dy - dz, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        rutosoto2 = 38 + 27 * soto.Length + 10 + 18 + 10 + dy - dz
    End Function
    ''' <summary>
    ''' Draws four factors under one root at 26 pixels per character, with the same 10-pixel
    ''' allowance per parenthesis. It returns 0 if any factor is empty.
    ''' </summary>
    Function ruto4(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String, sn4 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Or sn4 = "" Then
            Return 0
        End If
        Dim soto, sott As String
        Dim dq As Object
        soto = sn1 + "×" + sn2 + "×" + sn3 + "×" + sn4
        sott = soto.Replace("(", "")
        sott = sott.Replace(")", "")
        dq = (soto.Length - sott.Length) * 10
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(soto, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 26 * soto.Length + 120 + 27 - dq, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ruto4 = 38 + 26 * soto.Length + 120 + 5 + 27 - dq
    End Function
    ''' <summary>
    ''' Draws three factors under one root. It returns 0 if any is empty, otherwise 38+27*len+60.
    ''' </summary>
    Function ruto3(itix As Integer, itiy As Integer, sn1 As String, sn2 As String, sn3 As String) As Integer
        If sn1 = "" Or sn2 = "" Or sn3 = "" Then
            Return 0
        End If
        Dim soto As String
        soto = sn1 + "×" + sn2 + "×" + sn3
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(soto, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * soto.Length + 30 + 76, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ruto3 = 38 + 27 * soto.Length + 10 + 28 + 22
    End Function
    ''' <summary>
    ''' Draws √sn and returns 38+27*len+10, or 0 for an empty sn.
    ''' </summary>
    Function ruto(itix As Integer, itiy As Integer, sn As String) As Integer
        If sn = "" Then
            Return 0
        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        g.DrawString(sn, fnbig, Brushes.Black, 38, 0)
        g.DrawLine(rutopen, 38, 5, 27 * sn.Length + 20 + 38, 5)
        ggb.DrawImage(mgaa, itix, itiy)
        ruto = 38 + 27 * sn.Length + 10
    End Function
    ''' <summary>
    ''' Draws (√sn), or (-√sn) when fugoa is -1, with an optional exponent. A minus sign shifts
    ''' everything 30 pixels right. For "3", sign 1 and sisu 2, the exponent is at 120 and the
    ''' return is 130.
    ''' </summary>
    Function rutokakko(itix As Integer, itiy As Integer, fugoa As Integer, sn As String, sisu As Integer) As Integer
        Dim dx1, fuka As Integer
        If sn = "" Then
            Return 0

        End If
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        If fugoa = -1 Then
            g.DrawString("(-√", fnbig, Brushes.Black, 0, 0)
            fuka = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            fuka = 0
        End If
        g.DrawString(sn, fnbig, Brushes.Black, 53 + fuka, 0)
        g.DrawLine(rutopen, 58 + fuka, 5, 27 * sn.Length + 73 + fuka, 5)
        g.DrawString(")", fnbig, Brushes.Black, 38 + 27 * sn.Length + 32 + fuka, 0)
        If sisu > 1 Then
            ' The Integer sisu is passed where DrawString expects a string and is converted
            ' implicitly.
            g.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * sn.Length + 55 + fuka, 0)
            dx1 = 38 + 27 * sn.Length + 65 + fuka
        Else
            dx1 = 38 + 27 * sn.Length + 45 + fuka
        End If
        ggb.DrawImage(mgaa, itix, itiy)
        rutokakko = dx1
    End Function
    ''' <summary>
    ''' Draws usn over ssn under a single tall root sign and returns 38+27*maxLen+15, or 0 only when
    ''' both are empty.
    ''' </summary>
    Function rutobun(itix As Integer, itiy As Integer, usn As String, ssn As String) As Integer
        Dim dx0, dx2 As Integer
        Dim maxn As String
        If usn.Length > ssn.Length Then
            maxn = usn
        Else
            maxn = ssn
        End If
        If ssn = "" And usn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        g.DrawString("√", fnbig, Brushes.Black, 0, 0)
        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' A one-line root sign is stretched to twice its height so it spans both lines. Because
        ' mgaa was whitened first, the stretch also repaints all of mgbb. The interpolation mode
        ' stays set on gb for later draws.
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        ' A white patch is laid just right of the stretched sign before the overline and bar are
        ' drawn over it.
        gb.FillRectangle(Brushes.White, 38, 0, 45, 20)

        gb.DrawLine(rutopen, 35, 5, 27 * maxn.Length + 20 + 38, 5)
        gb.DrawLine(rutopen, 40, 54, 27 * maxn.Length + 20 + 35, 54)

        dx0 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 38, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38 + dx0, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 38 + dx0, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 38, 50)
        End If
        ggb.DrawImage(mgbb, itix, itiy)
        dx2 = 38 + 27 * maxn.Length + 15

        Return dx2
    End Function

    ''' <summary>
    ''' Same layout as rutobun, but wrapped in tall parentheses with an optional minus and exponent.
    ''' It returns 0 only when both texts are empty.
    ''' </summary>
    Function rutobunkakko(itix As Integer, itiy As Integer, fugoa As Integer, usn As String, ssn As String, sisu As Integer) As Integer
        Dim dx0, dx1, dx2, dx6 As Integer
        Dim maxn As String
        If usn.Length > ssn.Length Then
            maxn = usn
        Else
            maxn = ssn
        End If
        If ssn = "" And usn = "" Then Return 0
        g.FillRectangle(Brushes.White, 0, 0, 550, 80)
        If fugoa = -1 Then
            ' The spaces reserve room for a minus. The minus itself is drawn after stretching so
            ' it keeps normal height, while both parentheses are stretched with the root sign.
            g.DrawString("(  √", fnbig, Brushes.Black, 0, 0)
            dx6 = 30
        Else
            g.DrawString("(√", fnbig, Brushes.Black, 0, 0)
            dx6 = -2
        End If
        dx1 = 38 + 27 * maxn.Length + 17 + 20 + dx6
        g.DrawString(")", fnbig, Brushes.Black, dx1, 0)
        gb.InterpolationMode = InterpolationMode.HighQualityBicubic
        gb.DrawImage(mgaa, 0, 0, 550, 160)
        If fugoa = -1 Then
            gb.DrawString("-", fnbig, Brushes.Black, 20, 25)
        Else

        End If

        gb.FillRectangle(Brushes.White, 56 + dx6, 0, 45, 20)

        gb.DrawLine(rutopen, 53 + dx6, 5, 27 * maxn.Length + 78 + dx6, 5)
        gb.DrawLine(rutopen, 60 + dx6, 54, 27 * maxn.Length + 75 + dx6, 54)

        dx0 = Math.Abs(usn.Length - ssn.Length) * 27 / 2
        If usn.Length > ssn.Length Then
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + dx6, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + dx0 + dx6, 50)
        Else
            gb.DrawString(usn, fnbig, Brushes.Black, 58 + dx0 + dx6, 3)
            gb.DrawString(ssn, fnbig, Brushes.Black, 58 + dx6, 50)
        End If
        ' When sisu exceeds 1, the exponent is drawn at normal size near the top right and the
        ' width grows by 7 pixels.
        If sisu > 1 Then
            gb.DrawString(sisu, fnsisu, Brushes.Black, 38 + 27 * maxn.Length + 55 + dx6, 0)
            dx2 = 38 + 27 * maxn.Length + 60 + dx6
        Else
            dx2 = 38 + 27 * maxn.Length + 53 + dx6
        End If
        ggb.DrawImage(mgbb, itix, itiy)

        Return dx2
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
