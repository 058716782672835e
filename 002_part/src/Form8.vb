''' <summary>
''' Finds and counts the primes from 2 up to a number N typed into TextBox1 by repeated filtering
''' passes: each pass keeps the candidates not divisible by the current prime, and the smallest
''' value kept becomes the next prime. Each prime is appended to RichTextBox1 after the separator
''' ",/,", and Label1 shows the running count. When the text grows past 7477 characters, it is moved
''' into TextBox1 of the next window in the series Form9 to Form110, chosen by a counter local to
''' the click, and RichTextBox1 starts empty again. Closing this form closes all of those windows,
''' and a key filter lets only digits and Backspace be typed into TextBox1.
''' </summary>
Public Class Form8
    ''' <summary>
    ''' Runs the whole search within one click. It checks the input N, fills re with 0 to N, records
    ''' 2 directly, then repeats passes over re until a pass keeps no value. A pass reads re(3) up
    ''' to re(max + 1), collects the values not divisible by j in b, and copies b back into re from
    ''' slot 3, so every pass starts from the same slot. All state, the window counter included, is
    ''' local and rebuilt on every click, so a second click starts again at Form9 and overwrites the
    ''' text of each window it reaches.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Clearing the count first means an early return for empty or too large input leaves
        ' Label1 blank instead of showing the previous result.
        Label1.Text = ""

        ' Empty text is stopped here, before the comparisons below turn TextBox1.Text into a
        ' number; the message asks for a value.
        If TextBox1.Text = "" Then
            MessageBox.Show("値を入力して下さい。")
            Exit Sub
        End If

        ' The String is converted to a number for this comparison, so "1050000" passes and
        ' "1050001" is rejected with a message asking for 1050000 or less; the bound also caps re
        ' at 1050002 Long elements.
        If TextBox1.Text > 1050000 Then
            MessageBox.Show("1050000以下にして下さい")
            Exit Sub
        End If

        ' There is no prime below 2.
        If TextBox1.Text < 2 Then
            ' Inputs 0 and 1 end here with a count of 0 and an empty list, before any array is
            ' allocated.
            Label1.Text = 0
            RichTextBox1.Text = ""
            Exit Sub
        End If

        '配列の用意
        Dim re(TextBox1.Text + 1) As Long
        ' a and b run from 0 to N, re to N + 1 for the reset after the first pass when N is 3.
        ' re holds the candidates, a holds the primes in order from a(1), and b collects the
        ' survivors of one pass from b(1).
        Dim a(TextBox1.Text) As Long
        ' b does not run out of slots: the first pass reads only the N - 2 values from 3 to N, and
        ' later passes read fewer, so m stays at most N - 1.
        Dim b(TextBox1.Text) As Long

        'そのた宣言
        Dim i As Long
        ' i walks the slots of re during a pass, starting at 3, and j is the divisor of the
        ' current pass, starting at 2 and afterwards always the latest prime found.
        Dim j As Long
        ' m is the next free slot of b, so after a pass m - 1 values were kept.
        Dim m As Long
        ' n is both the count of primes found and the index of the last prime written to a.
        Dim n As Long
        ' max bounds the scan, which reads slots 3 to max + 1: before the first pass it is N - 1,
        ' so values 3 to N are read, and afterwards it is the previous pass's m, which covers
        ' exactly the m - 1 values kept.
        Dim max As Long
        ' kosu starts at 0 on every click, so the first block of text always goes to Form9.
        Dim kosu As Integer

        '個数を数える
        kosu = 0

        'エラトステネスの篩
        For n = 0 To TextBox1.Text
            re(n) = n
        Next

        ' Example with N = 10: max is 9, so the first scan reads slots 3 to 10 with j = 2. The
        ' value 2 itself is never scanned; it is stored in a(1) and shown directly below.
        max = TextBox1.Text - 1
        ' n starts at 1 because 2 is already counted, and RichTextBox1 starts with "2" so every
        ' later prime is appended after a separator.
        n = 1
        j = 2
        a(1) = 2
        RichTextBox1.Text = a(1)
        ' Each round is one pass with divisor j; the loop has no condition of its own and ends
        ' only through one of its two Exit While statements.
        While True

            ' Every pass starts at slot 3 because the copy at the end of the previous pass places
            ' the kept values from re(3) on, and m restarts at 1 so b is refilled from its first
            ' slot.
            i = 3
            m = 1
            ' The loop tests at the bottom, so its body runs once even when nothing is left to
            ' scan. With N = 2, max is 1 and the body reads re(3), which exists because re has N +
            ' 2 slots and is still 0; 0 Mod 2 is 0, so nothing is kept and the pass ends with m =
            ' 1.
            Do
                ' A value divisible by j falls into the empty branch and is dropped. From the
                ' second pass on, re(3) holds j itself, since j was taken from b(1), so j Mod j =
                ' 0 removes the prime from the candidates in the same pass that uses it.
                If re(i) Mod j = 0 Then

                Else
                    ' re is scanned in ascending order, so b is filled in ascending order too and
                    ' b(1) is the smallest value kept.
                    b(m) = re(i)
                    m = m + 1
                End If
                i = i + 1
            Loop Until i >= max + 2

            ' max becomes the number kept plus one, which is what the next scan needs. Example
            ' with N = 10: the pass with j = 2 keeps 3, 5, 7 and 9, so m = 5 and the next pass
            ' reads slots 3 to 6.
            max = m
            Dim st As Long
            ' Slots 1 to max + 2 are set to 0 first; slots above max + 2 keep values from earlier
            ' passes, but the next scan stops at max + 1 and never reaches them.
            For st = 1 To max + 2
                re(st) = 0
            Next
            ' Copying b(1) to b(max) into re(3) to re(max + 2) puts the kept values in slots 3 to
            ' max + 1. The last value copied, b(m), was not written by this pass and may come from
            ' an earlier one, but it lands in slot max + 2, outside the next scan. Example with N
            ' = 10 and j = 3: 5 and 7 are kept, m = 3, and re(3) to re(5) become 5, 7 and the 7
            ' left in b(3) by the first pass; only slots 3 and 4 are read next.
            For st = 1 To max
                re(st + 2) = b(st)
            Next
            'max+2まで0に初期化
            'おいてあったものを入れる

            'リセットすべき部分のreを０にして、メンバーのみをもう一度入れる。
            If m = 1 Then
                ' m is still 1 only when this pass kept nothing, as on the first pass when N is 2.
                ' Example with N = 10: after the pass for 7 nothing is left, and the count
                ' shown is 4 (2, 3, 5, 7).
                Label1.Text = n
                Exit While
            End If

            ' The smallest value kept is the next prime, because it is not divisible by any prime
            ' found so far and every value below it has already been removed or recorded. It
            ' becomes both the divisor of the next pass and the next entry in a.
            j = b(1)
            ' a(1) to a(n) hold the primes in ascending order; n is raised first so the new prime
            ' goes into the slot after the last one.
            n = n + 1
            a(n) = j
            ' Each prime adds the separator ",/," and its digits, so with N at most 1050000 an
            ' entry is at most 10 characters.
            RichTextBox1.Text = RichTextBox1.Text & ",/," & j.ToString
            ' The length is checked after every append, so a block moved out always ends with a
            ' whole prime and holds at most 7477 + 10 = 7487 characters. Blocks after the first
            ' start with the separator, because the emptied box has no leading prime.
            If RichTextBox1.Text.Length > 7477 Then

                ' kosu counts the blocks moved so far and picks the window that receives the
                ' next one.
                kosu = kosu + 1
                ' Counter value k sends the text to Form(k + 8), from Form9 for 1 to Form110 for
                ' 102; once the counter passes 102 no case matches, and the text stays in
                ' RichTextBox1.
                Select Case kosu
                    ' Within each case the order matters: the window is shown, its TextBox1
                    ' receives the text before RichTextBox1 is cleared, and BringToFront puts this
                    ' form back in front of the window just shown.
                    Case 1
                        Form9.Show()
                        Form9.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 2
                        Form10.Show()
                        Form10.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 3
                        Form11.Show()
                        Form11.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 4
                        Form12.Show()
                        Form12.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 5
                        Form13.Show()
                        Form13.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 6
                        Form14.Show()
                        Form14.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 7
                        Form15.Show()
                        Form15.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 8
                        Form16.Show()
                        Form16.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 9
                        Form17.Show()
                        Form17.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 10
                        Form18.Show()
                        Form18.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 11
                        Form19.Show()
                        Form19.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 12
                        Form20.Show()
                        Form20.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 13
                        Form21.Show()
                        Form21.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 14
                        Form22.Show()
                        Form22.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 15
                        Form23.Show()
                        Form23.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 16
                        Form24.Show()
                        Form24.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 17
                        Form25.Show()
                        Form25.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 18
                        Form26.Show()
                        Form26.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 19
                        Form27.Show()
                        Form27.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 20
                        Form28.Show()
                        Form28.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 21
                        Form29.Show()
                        Form29.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 22
                        Form30.Show()
                        Form30.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 23
                        Form31.Show()
                        Form31.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 24
                        Form32.Show()
                        Form32.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 25
                        Form33.Show()
                        Form33.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 26
                        Form34.Show()
                        Form34.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 27
                        Form35.Show()
                        Form35.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 28
                        Form36.Show()
                        Form36.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 29
                        Form37.Show()
                        Form37.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 30
                        Form38.Show()
                        Form38.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 31
                        Form39.Show()
                        Form39.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 32
                        Form40.Show()
                        Form40.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 33
                        Form41.Show()
                        Form41.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 34
                        Form42.Show()
                        Form42.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 35
                        Form43.Show()
                        Form43.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 36
                        Form44.Show()
                        Form44.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 37
                        Form45.Show()
                        Form45.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 38
                        Form46.Show()
                        Form46.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 39
                        Form47.Show()
                        Form47.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 40
                        Form48.Show()
                        Form48.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 41
                        Form49.Show()
                        Form49.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 42
                        Form50.Show()
                        Form50.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 43
                        Form51.Show()
                        Form51.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 44
                        Form52.Show()
                        Form52.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 45
                        Form53.Show()
                        Form53.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 46
                        Form54.Show()
                        Form54.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 47
                        Form55.Show()
                        Form55.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 48
                        Form56.Show()
                        Form56.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 49
                        Form57.Show()
                        Form57.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 50
                        Form58.Show()
                        Form58.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 51
                        Form59.Show()
                        Form59.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 52
                        Form60.Show()
                        Form60.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 53
                        Form61.Show()
                        Form61.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 54
                        Form62.Show()
                        Form62.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 55
                        Form63.Show()
                        Form63.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 56
                        Form64.Show()
                        Form64.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 57
                        Form65.Show()
                        Form65.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 58
                        Form66.Show()
                        Form66.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 59
                        Form67.Show()
                        Form67.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 60
                        Form68.Show()
                        Form68.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 61
                        Form69.Show()
                        Form69.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 62
                        Form70.Show()
                        Form70.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 63
                        Form71.Show()
                        Form71.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 64
                        Form72.Show()
                        Form72.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 65
                        Form73.Show()
                        Form73.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 66
                        Form74.Show()
                        Form74.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 67
                        Form75.Show()
                        Form75.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 68
                        Form76.Show()
                        Form76.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 69
                        Form77.Show()
                        Form77.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 70
                        Form78.Show()
                        Form78.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 71
                        Form79.Show()
                        Form79.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 72
                        Form80.Show()
                        Form80.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 73
                        Form81.Show()
                        Form81.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 74
                        Form82.Show()
                        Form82.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 75
                        Form83.Show()
                        Form83.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 76
                        Form84.Show()
                        Form84.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 77
                        Form85.Show()
                        Form85.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 78
                        Form86.Show()
                        Form86.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 79
                        Form87.Show()
                        Form87.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 80
                        Form88.Show()
                        Form88.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 81
                        Form89.Show()
                        Form89.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 82
                        Form90.Show()
                        Form90.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 83
                        Form91.Show()
                        Form91.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 84
                        Form92.Show()
                        Form92.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 85
                        Form93.Show()
                        Form93.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 86
                        Form94.Show()
                        Form94.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 87
                        Form95.Show()
                        Form95.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 88
                        Form96.Show()
                        Form96.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 89
                        Form97.Show()
                        Form97.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 90
                        Form98.Show()
                        Form98.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 91
                        Form99.Show()
                        Form99.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 92
                        Form100.Show()
                        Form100.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 93
                        Form101.Show()
                        Form101.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 94
                        Form102.Show()
                        Form102.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 95
                        Form103.Show()
                        Form103.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 96
                        Form104.Show()
                        Form104.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 97
                        Form105.Show()
                        Form105.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 98
                        Form106.Show()
                        Form106.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 99
                        Form107.Show()
                        Form107.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 100
                        Form108.Show()
                        Form108.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 101
                        Form109.Show()
                        Form109.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()
                    Case 102
                        Form110.Show()
                        Form110.TextBox1.Text = RichTextBox1.Text
                        RichTextBox1.Text = ""
                        Me.BringToFront()

                End Select
            End If

            ' The count in Label1 follows n after every prime, and n equals the number of entries
            ' written to a and to the text.
            Label1.Text = n
            ' The other way out compares the count n with the numeric value of the input N.
            If n = TextBox1.Text Then Exit While
        End While
    End Sub

    ''' <summary>
    ''' Closes each of the windows Form9 to Form110 that Button1_Click may have filled, in the same
    ''' order, so they are closed along with this form.
    ''' </summary>
    Private Sub Form8_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form9.Close()
        Form10.Close()
        Form11.Close()
        Form12.Close()
        Form13.Close()
        Form14.Close()
        Form15.Close()
        Form16.Close()
        Form17.Close()
        Form18.Close()
        Form19.Close()
        Form20.Close()
        Form21.Close()
        Form22.Close()
        Form23.Close()
        Form24.Close()
        Form25.Close()
        Form26.Close()
        Form27.Close()
        Form28.Close()
        Form29.Close()
        Form30.Close()
        Form31.Close()
        Form32.Close()
        Form33.Close()
        Form34.Close()
        Form35.Close()
        Form36.Close()
        Form37.Close()
        Form38.Close()
        Form39.Close()
        Form40.Close()
        Form41.Close()
        Form42.Close()
        Form43.Close()
        Form44.Close()
        Form45.Close()
        Form46.Close()
        Form47.Close()
        Form48.Close()
        Form49.Close()
        Form50.Close()
        Form51.Close()
        Form52.Close()
        Form53.Close()
        Form54.Close()
        Form55.Close()
        Form56.Close()
        Form57.Close()
        Form58.Close()
        Form59.Close()
        Form60.Close()
        Form61.Close()
        Form62.Close()
        Form63.Close()
        Form64.Close()
        Form65.Close()
        Form66.Close()
        Form67.Close()
        Form68.Close()
        Form69.Close()
        Form70.Close()
        Form71.Close()
        Form72.Close()
        Form73.Close()
        Form74.Close()
        Form75.Close()
        Form76.Close()
        Form77.Close()
        Form78.Close()
        Form79.Close()
        Form80.Close()
        Form81.Close()
        Form82.Close()
        Form83.Close()
        Form84.Close()
        Form85.Close()
        Form86.Close()
        Form87.Close()
        Form88.Close()
        Form89.Close()
        Form90.Close()
        Form91.Close()
        Form92.Close()
        Form93.Close()
        Form94.Close()
        Form95.Close()
        Form96.Close()
        Form97.Close()
        Form98.Close()
        Form99.Close()
        Form100.Close()
        Form101.Close()
        Form102.Close()
        Form103.Close()
        Form104.Close()
        Form105.Close()
        Form106.Close()
        Form107.Close()
        Form108.Close()
        Form109.Close()
        Form110.Close()
    End Sub


    ''' <summary>
    ''' Filters typed characters for TextBox1 so that only the digits 0 to 9 and Backspace reach the
    ''' box; with no minus sign or decimal point, typed input can only form a non-negative whole
    ''' number for Button1_Click.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Characters are compared by code, so anything below "0" or above "9" is refused unless it
        ' is Backspace, which stays allowed so entries can be corrected; setting Handled stops the
        ' key from being added.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            'e.Handledをtrueにする
            e.Handled = True
        End If
    End Sub
End Class
