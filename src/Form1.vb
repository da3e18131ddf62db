''' <summary>
''' Plays and generates a Sudoku by keeping, for each step, the candidates of all 81 cells: a slot
''' holding 0 is ruled out, 1 to 9 is still open, and 11 to 19 is a chosen digit. Mouse clicks and
''' the random generator both set the shared position fields to one candidate and then call
''' numberselected. That call opens a new step and strikes the digit from the cell's row, column and
''' box. checkselection follows and keeps choosing any cell left with a single candidate. Painting,
''' undo and printing only read the current step, so undo is just a step back.
''' </summary>
Public Class Form1
    Dim _assembly As Reflection.Assembly
    Dim r As System.IO.BinaryReader 'read resource
    Dim sudoku(80, 2, 2, 2, 2, 2, 2) As Byte  'the first index tells the step
    ' the next 2 store positions of large squares
    ' the next two that small squares within the large square and the next two store the exact position of the cell
    Dim sustep As Byte
    ''' <summary>
    ''' Shared position of one candidate as large column, large row, small column, small row, then
    ''' slot column and slot row inside the cell; MouseClick, checkselection and generatesudoku set
    ''' these before calling numberselected.
    ''' </summary>
    Dim xl, yl, xs, ys, nx, ny As Byte
    Dim randomgenerator As New Random
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim n As Byte
        n = 1
        For i = 1 To 3
            For j = 1 To 3
                For k = 1 To 3
                    For l = 1 To 3
                        For m = 1 To 3
                            For p = 1 To 3
                                ' The slot at (p-1, m-1) gets n = (m-1)*3 + p, so slot column 2,
                                ' slot row 1 holds 6; n restarts at 1 for each cell, giving every
                                ' cell the digits 1 to 9.
                                sudoku(sustep, j - 1, i - 1, l - 1, k - 1, p - 1, m - 1) = n
                                n = n + 1
                            Next
                        Next
                        n = 1
                    Next
                Next
            Next
        Next
    End Sub

    Private Sub Form1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        Dim rx, ry As Integer
        rx = e.X - 400
        ry = e.Y - 100
        nx = 0
        xs = 0
        xl = 0
        ny = 0
        ys = 0
        yl = 0
        ' Only clicks strictly inside the 540-pixel grid whose corner is at (400, 100) are
        ' handled.
        If rx > 0 And rx < 540 And ry > 0 And ry < 540 Then
            ' Each 20-pixel band counts one slot column, carrying into the small and large column
            ' every third step; rx = 75 gives 55 (nx 1), 35 (nx 2), 15 (nx 0, xs 1), then -5
            ' stops, so the click lands in slot 0 of cell column 1 of box column 0.
            While rx > 0
                rx = rx - 20
                If rx > 0 Then
                    nx = nx + 1
                    If nx = 3 Then
                        nx = 0
                        xs = xs + 1
                        If xs = 3 Then
                            xs = 0
                            xl = xl + 1
                        End If
                    End If
                End If
            End While
            ' Rows are decoded the same way from the vertical offset.
            While ry > 0
                ry = ry - 20
                If ry > 0 Then
                    ny = ny + 1
                    If ny = 3 Then
                        ny = 0
                        ys = ys + 1
                        If ys = 3 Then
                            ys = 0
                            yl = yl + 1
                        End If
                    End If
                End If
            End While
            ' numberselected ignores a slot that is already ruled out or chosen, but the repaint
            ' still runs.
            numberselected()
            checkselection()
            Form1_Paint(Nothing, Nothing)
        End If
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Drawing goes through CreateGraphics instead of e.Graphics, so the click, undo and
        ' generate handlers can call this with Nothing.
        Dim draw As Graphics = CreateGraphics()
        draw.FillRectangle(Brushes.White, 400, 100, 540, 540)
        Dim blackline As New Pen(Color.Black, 3)
        ' Thick lines every 180 pixels mark the boxes; the thin lines below, every 60 pixels, mark
        ' cells.
        For i = 0 To 3
            draw.DrawLine(blackline, 400, i * 6 * 30 + 100, 940, i * 6 * 30 + 100)
            draw.DrawLine(blackline, i * 6 * 30 + 400, 100, i * 6 * 30 + 400, 640)
        Next
        For i = 0 To 9
            draw.DrawLine(Pens.Black, 400, i * 60 + 100, 940, i * 60 + 100)
            draw.DrawLine(Pens.Black, i * 60 + 400, 100, i * 60 + 400, 640)
        Next
        Dim printFont As New Font("arial", 42, FontStyle.Regular)
        Dim printFont2 As New Font("arial", 16, FontStyle.Regular)
        Dim sb As New SolidBrush(Color.Black)
        Dim hs As Byte
        Label2.Text = "This is step  " & sustep
        For a = 1 To 3
            For b = 1 To 3
                For c = 1 To 3
                    For d = 1 To 3
                        Dim removed As Byte
                        removed = 0
                        ' Counts ruled-out slots, and hs keeps the last nonzero one, which is the
                        ' only one when exactly eight are zero.
                        For h = 0 To 2
                            For v = 0 To 2
                                If sudoku(sustep, b - 1, a - 1, d - 1, c - 1, v, h) = 0 Then
                                    removed = removed + 1
                                Else
                                    hs = sudoku(sustep, b - 1, a - 1, d - 1, c - 1, v, h)
                                End If
                            Next
                        Next
                        ' With one candidate left the cell shows a large digit; otherwise each of
                        ' its nine slots is drawn small on a 20-pixel pitch, so a cell with every
                        ' slot at 0 shows nine blanks.
                        If removed <> 8 Then
                            For j = 1 To 3
                                For i = 1 To 3
                                    Dim kh As String
                                    kh = sudoku(sustep, b - 1, a - 1, d - 1, c - 1, i - 1, j - 1)
                                    If kh = "0" Then
                                        kh = " "
                                    End If
                                    draw.DrawString(kh, printFont2, sb, 400 + (i - 1) * 20 + (d - 1) * 60 + (b - 1) * 180, 100 + (j - 1) * 20 + (c - 1) * 60 + (a - 1) * 180)
                                Next
                            Next
                        Else
                            ' Chosen digits are stored plus 10, so 17 is drawn as 7.
                            If hs > 9 Then
                                hs = hs - 10
                            End If
                            draw.DrawString(hs, printFont, sb, 400 + (d - 1) * 60 + (b - 1) * 180, 100 + (c - 1) * 60 + (a - 1) * 180)
                        End If
                    Next
                Next
            Next
        Next
        blackline.Dispose()
        printFont.Dispose()
        printFont2.Dispose()
        sb.Dispose()
        draw.Dispose()
    End Sub

    Private Sub numberselected()
        ' Acts only on a slot that is still open, neither 0 nor an already chosen value of 10 or
        ' more.
        If sudoku(sustep, xl, yl, xs, ys, nx, ny) <> 0 And sudoku(sustep, xl, yl, xs, ys, nx, ny) < 10 Then
            ' Below step 80 the new step starts as a copy of the one before it, which keeps step 0
            ' as the untouched grid.
            If sustep < 80 Then
                sustep = sustep + 1
                ' Each step starts as a full copy of the previous one, so undo only has to lower
                ' sustep. A choice at step 80 works in place.
                For i = 1 To 3
                    For j = 1 To 3
                        For k = 1 To 3
                            For l = 1 To 3
                                For m = 1 To 3
                                    For p = 1 To 3
                                        sudoku(sustep, j - 1, i - 1, l - 1, k - 1, p - 1, m - 1) = sudoku(sustep - 1, j - 1, i - 1, l - 1, k - 1, p - 1, m - 1)
                                    Next
                                Next
                            Next
                        Next
                    Next
                Next
            End If '80 is the last step taking you to 81
            sudoku(sustep, xl, yl, xs, ys, nx, ny) = sudoku(sustep, xl, yl, xs, ys, nx, ny) + 10 ' whenever it is more than 9 it holds the number selected by the user
            ' Clears the other eight slots of the chosen cell.
            For i = 0 To 2
                For j = 0 To 2
                    If Not (j = nx And i = ny) Then
                        sudoku(sustep, xl, yl, xs, ys, j, i) = 0
                    End If
                Next
            Next
            ' Varies the large and small column while keeping both row indices, which strikes the
            ' digit from every other cell in the same grid row.
            For i = 0 To 2
                For j = 0 To 2
                    If Not (j = xs And i = xl) Then
                        sudoku(sustep, i, yl, j, ys, nx, ny) = 0
                    End If
                Next
            Next
            ' Varies the large and small row while keeping both column indices, striking the digit
            ' from the same grid column.
            For i = 0 To 2
                For j = 0 To 2
                    If Not (j = ys And i = yl) Then
                        sudoku(sustep, xl, i, xs, j, nx, ny) = 0
                    End If
                Next
            Next
            ' Varies the small column and row inside the same box, striking the digit from the
            ' box's other cells.
            For i = 0 To 2
                For j = 0 To 2
                    If Not (j = ys And i = xs) Then
                        sudoku(sustep, xl, yl, i, j, nx, ny) = 0
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Appending to the name from GetTempFileName gives a new path beside the empty temp file
        ' that the call creates.
        Dim filepath As String = System.IO.Path.GetTempFileName
        filepath = filepath & "sudoku.pdf"
        r = New System.IO.BinaryReader(_assembly.GetManifestResourceStream("Windowsform2.sudoku.pdf"))
        ' ReadBytes stops at the end of the stream, so the large count just reads the whole
        ' embedded resource; the write is in append mode.
        My.Computer.FileSystem.WriteAllBytes(filepath, r.ReadBytes(100000000), True)
        r.Close()
        Dim startInfo As New ProcessStartInfo(filepath)
        ' Hands the PDF path to Process.Start, so the system opens it with whatever program is set
        ' for that file type.
        System.Diagnostics.Process.Start(startInfo)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Step 0 is the floor; earlier steps are never changed by later ones, so lowering sustep
        ' restores them.
        If (sustep <> 0) Then
            sustep = sustep - 1
            Form1_Paint(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim pd As New Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf Me.MyDoc_PrintPage
        ' Prints to the default printer, and MyDoc_PrintPage draws the single page.
        pd.Print()
    End Sub
    Private Sub MyDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' 543 rather than 540 also takes in the thick right and bottom border lines.
        Dim Bitmap1 As New Bitmap(543, 543)
        ' CopyFromScreen takes screen coordinates, so the grid's place on the form is turned into
        ' its place on screen, and the grid must be visible when printing.
        Dim rect As New Rectangle(PointToScreen(New Point(400, 100)), New Size(543, 543))
        Dim graph As Graphics = Graphics.FromImage(Bitmap1)
        graph.CopyFromScreen(rect.Location, New Point(0, 0), rect.Size)
        graph.Dispose()
        ' The grid image is placed 100 units in from the page's top-left corner.
        e.Graphics.DrawImage(Bitmap1, 100, 100)
        Bitmap1.Dispose()
    End Sub

    Private Sub checkselection()
        Dim sp, numberofc As Byte
        numberofc = 0
        ' Each cell with a single open candidate gets selected, which can leave new single
        ' candidates elsewhere. The loop runs again until a pass selects nothing.
        While numberofc = 0
            numberofc = 1
            ' Walks all 81 cells of the current step.
            For i = 0 To 2
                For j = 0 To 2
                    For k = 0 To 2
                        For l = 0 To 2
                            Dim c As Byte
                            c = 0
                            For m = 0 To 2
                                For p = 0 To 2
                                    If sudoku(sustep, i, j, k, l, m, p) = 0 Then
                                        c = c + 1
                                    Else
                                        ' sp and the position fields follow the last nonzero slot,
                                        ' so when eight slots are zero they point at the lone
                                        ' candidate; sp < 10 leaves cells that are already chosen
                                        ' alone.
                                        sp = sudoku(sustep, i, j, k, l, m, p)
                                        xl = i
                                        yl = j
                                        xs = k
                                        ys = l
                                        nx = m
                                        ny = p
                                    End If
                                Next
                            Next
                            If c = 8 And sp < 10 Then
                                ' numberselected moves sustep forward during the scan, so the rest
                                ' of the pass reads the new step; it also keeps the position
                                ' fields set here.
                                numberselected()
                                numberofc = 0
                            End If
                        Next
                    Next
                Next
            Next
        End While
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Retries whole generations until one reaches step 80.
        While sustep <> 80
            generatesudoku()
        End While
        ' Shows step 79 rather than step 80.
        sustep = sustep - 1
        Form1_Paint(Nothing, Nothing)
    End Sub

    Private Sub generatesudoku()
        ' Every attempt restarts from step 0, which still holds the grid filled in Form1_Load.
        sustep = 0
        Dim c As Byte
        c = 0
        While c = 0 And sustep < 80
            ' Picks a random candidate; if it is already ruled out or chosen, nothing changes and
            ' the loop draws again.
            xl = randomgenerator.Next(0, 3)
            yl = randomgenerator.Next(0, 3)
            xs = randomgenerator.Next(0, 3)
            ys = randomgenerator.Next(0, 3)
            nx = randomgenerator.Next(0, 3)
            ny = randomgenerator.Next(0, 3)
            numberselected()
            ' Fills in every cell forced by the random choice before checking for a dead end.
            checkselection()
            For i = 0 To 2
                For j = 0 To 2
                    For k = 0 To 2
                        For l = 0 To 2
                            Dim g As Byte
                            g = 0
                            For m = 0 To 2
                                For p = 0 To 2
                                    If sudoku(sustep, i, j, k, l, m, p) = 0 Then
                                        g = g + 1
                                    End If
                                Next
                            Next
                            ' A cell with all nine slots at 0 has no digit left, so c = 1 ends
                            ' this attempt; with sustep still below 80, Button4 starts another
                            ' one.
                            If g = 9 Then
                                c = 1
                            End If
                        Next
                    Next
                Next
            Next
        End While
    End Sub
End Class
