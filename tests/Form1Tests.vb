''' <summary>
''' Drives a shown Form1 (under Xvfb) through its own buttons and MouseClick wiring, and reads the
''' grid from its private sudoku field: sudoku(step, box column, box row, cell column in box, cell
''' row in box, candidate column, candidate row).
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Subclassing gives the tests access to the protected OnMouseClick, so clicks can be fired at
    ''' exact coordinates without real mouse input.
    ''' </summary>
    Private Class ClickableForm1
        Inherits Windowsform2.Form1

        Sub ClickCandidate(row As Integer, column As Integer, digit As Integer)
            ' The candidate grid starts at (400, 100). Each cell is 60 px and holds a 3×3 block of
            ' 20 px candidate slots, and the +10 hits a slot's centre. For example, row 1, column
            ' 2, digit 5 gives x = 400 + 60 + 20 + 10 = 490 and y = 100 + 0 + 20 + 10 = 130.
            ClickAt(400 + (column - 1) * 60 + ((digit - 1) Mod 3) * 20 + 10, 100 + (row - 1) * 60 + ((digit - 1) \ 3) * 20 + 10)
        End Sub

        Sub ClickAt(x As Integer, y As Integer)
            ' Calling OnMouseClick directly runs every handler wired to MouseClick synchronously,
            ' as one left click with no wheel delta.
            OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    Private Shared Function ShowNew() As ClickableForm1
        Dim form As New ClickableForm1
        form.Show()
        ' Pumping messages after Show lets Load and the first paint finish before a test reads any
        ' state.
        Application.DoEvents()
        Return form
    End Function

    Private Shared Sub Press(form As Form, button As String)
        ' Controls(name) looks the control up by its Name, and PerformClick raises Click as a user
        ' press would. DoEvents then drains whatever messages the handler posted.
        CType(form.Controls(button), Button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function StepShown(form As Form) As String
        Return form.Controls("Label2").Text
    End Function

    Private Shared Function Field(form As Form, name As String) As Object
        ' Reflection goes through Form1 itself because GetField on the subclass type does not
        ' return private fields declared in a base class.
        Return GetType(Windowsform2.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>The cell's nine candidate slots at a step, slot d - 1 for digit d.</summary>
    Private Shared Function Cell(form As Form, stepIndex As Integer, row As Integer, column As Integer) As Integer()
        Dim sudoku = CType(Field(form, "sudoku"), Byte(,,,,,,))
        ' Row r and column c select box ((c-1)\3, (r-1)\3) and offset ((c-1) Mod 3, (r-1) Mod 3)
        ' within it. Slot d selects candidate column d Mod 3 and row d \ 3, the same 3×3 layout
        ' ClickCandidate aims at. For example, row 2, column 4, digit 5 maps to box (1,0), cell
        ' (0,1), candidate (1,1).
        Return Enumerable.Range(0, 9).Select(Function(d) CInt(sudoku(stepIndex, (column - 1) \ 3, (row - 1) \ 3, (column - 1) Mod 3, (row - 1) Mod 3, d Mod 3, d \ 3))).ToArray()
    End Function

    Private Shared Sub AssertFullCandidates(form As Form, stepIndex As Integer)
        For row = 1 To 9
            For column = 1 To 9
                ' A full cell holds d in slot d - 1 for every digit, meaning no candidate has been
                ' removed yet.
                Assert.Equal(Enumerable.Range(1, 9), Cell(form, stepIndex, row, column))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Asserts that every cell holds one value and that every row, column and box holds the digits
    ''' 1 to 9 once; returns the values (a chosen digit is 10 more).
    ''' </summary>
    Private Shared Function FullGrid(form As Form, stepIndex As Integer) As Integer(,)
        Dim values(8, 8) As Integer
        For row = 1 To 9
            For column = 1 To 9
                ' Single fails when a cell has no remaining candidate or more than one, so only
                ' fully determined grids pass.
                values(row - 1, column - 1) = Assert.Single(Cell(form, stepIndex, row, column).Where(Function(v) v <> 0))
            Next
        Next
        For i = 0 To 8
            Dim rowDigits, columnDigits, boxDigits As New List(Of Integer)
            For j = 0 To 8
                ' Mod 10 strips the chosen marker, so 15 and 5 both count as digit 5.
                rowDigits.Add(values(i, j) Mod 10)
                columnDigits.Add(values(j, i) Mod 10)
                ' For box i, the row block is i \ 3 and the column block is i Mod 3, and j walks
                ' the box's cells in reading order. For example, i = 4 and j = 5 give row 4,
                ' column 5.
                boxDigits.Add(values((i \ 3) * 3 + j \ 3, (i Mod 3) * 3 + j Mod 3) Mod 10)
            Next
            For Each unit In {rowDigits, columnDigits, boxDigits}
                ' A unit sorted back to exactly 1..9 holds each digit once, with none missing or
                ' repeated.
                Assert.Equal(Enumerable.Range(1, 9), unit.OrderBy(Function(v) v))
            Next
        Next
        Return values
    End Function

    ''' <summary>Runs a body that loops forever when its fault comes back, and fails it after a minute.</summary>
    Private Shared Sub Bounded(body As Action)
        Dim failure As Exception = Nothing
        ' The body runs on a background thread, so a run that never ends cannot keep the test
        ' process alive after Join gives up.
        Dim worker As New Threading.Thread(Sub()
                                               Try
                                                   body()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub) With {.IsBackground = True}
        worker.Start()
        Assert.True(worker.Join(60000), "still running after a minute")
        ' ExceptionDispatchInfo rethrows the worker's exception with its original stack trace.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    <Fact>
    Sub StartMakesForm1TheMainFormWithTheFullGrid()
        Dim myApplication = GetType(Windowsform2.Form1).Assembly.GetType("Windowsform2.My.MyApplication")
        Dim instance = Activator.CreateInstance(myApplication, True)
        Dim flags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
        ' OnCreateMainForm sets MainForm the way application startup does, without starting a
        ' message loop.
        myApplication.GetMethod("OnCreateMainForm", flags).Invoke(instance, Nothing)
        Using form = Assert.IsType(Of Windowsform2.Form1)(myApplication.GetProperty("MainForm", flags).GetValue(instance))
            Assert.Contains("go back one step", form.Controls("Label1").Text)
            form.Show()
            Application.DoEvents()
            Assert.Equal("This is step  0", StepShown(form))
            AssertFullCandidates(form, 0)
            Press(form, "Button2")
            ' Going back from step 0 leaves the Byte step counter at 0. The expected value is a
            ' Byte because Assert.Equal compares the boxed types.
            Assert.Equal(CByte(0), Field(form, "sustep"))
        End Using
    End Sub

    <Fact>
    Sub ClickChoosesTheCandidateUnderThePointerAndGoBackUndoesIt()
        Using form = ShowNew()
            form.ClickCandidate(1, 1, 5)
            Assert.Equal("This is step  1", StepShown(form))
            ' The chosen digit is stored as digit + 10, and the cell's other slots are cleared.
            Assert.Equal({0, 0, 0, 0, 15, 0, 0, 0, 0}, Cell(form, 1, 1, 1))
            For i = 2 To 9
                Assert.Equal(0, Cell(form, 1, 1, i)(4))
                Assert.Equal(0, Cell(form, 1, i, 1)(4))
            Next
            Assert.Equal(0, Cell(form, 1, 2, 2)(4))
            Assert.Equal(0, Cell(form, 1, 3, 3)(4))
            ' Cells outside row 1, column 1 and the first box keep candidate 5.
            Assert.Equal(5, Cell(form, 1, 2, 4)(4))
            Assert.Equal(5, Cell(form, 1, 9, 9)(4))

            ' (100, 50) lies outside the grid. Clicking 5 at (1, 2), already eliminated by the
            ' first choice, also changes nothing, so the step stays 1.
            form.ClickAt(100, 50)
            form.ClickCandidate(1, 2, 5)
            Assert.Equal(CByte(1), Field(form, "sustep"))

            Press(form, "Button2")
            Assert.Equal("This is step  0", StepShown(form))
            AssertFullCandidates(form, 0)
        End Using
    End Sub

    <Fact>
    Sub ACellLeftWithOneCandidateGetsItWhereverItStands()
        Using form = ShowNew()
            ' Digits 1 to 7 in row 1 leave cells (1,1) and (1,2) with only 8 and 9. Choosing 8 at
            ' (4, 2) then strips 8 from column 2, so (1,2) is left with 9 and gets it
            ' automatically. That in turn leaves (1,1) with only 8: eight clicks plus two
            ' automatic steps reach step 10.
            For Each click In {(1, 3, 1), (1, 4, 2), (1, 5, 3), (1, 6, 4), (1, 7, 5), (1, 8, 6), (1, 9, 7), (4, 2, 8)}
                form.ClickCandidate(click.Item1, click.Item2, click.Item3)
            Next
            Assert.Equal("This is step  10", StepShown(form))
            Assert.Equal(19, Cell(form, 10, 1, 2)(8))
            Assert.Equal(18, Cell(form, 10, 1, 1)(7))
            For row = 2 To 9
                Assert.Equal(0, Cell(form, 10, row, 1)(7))
            Next
            Assert.Equal(0, Cell(form, 10, 2, 3)(7))
            Assert.Equal(0, Cell(form, 10, 3, 2)(7))
        End Using
    End Sub

    <Fact>
    Sub GenerateShowsAFullGridAndAChoiceAtTheLastStepKeepsTheOneBefore()
        Bounded(Sub()
                    Using form = ShowNew()
                        Press(form, "Button4")
                        Assert.Equal("This is step  79", StepShown(form))
                        Dim values = FullGrid(form, 79)
                        ' Two cells are still open at step 79; choosing one chooses the other at step 80.
                        Dim open = Enumerable.Range(0, 81).First(Function(i) values(i \ 9, i Mod 9) < 10)
                        form.ClickCandidate(open \ 9 + 1, open Mod 9 + 1, values(open \ 9, open Mod 9))
                        Assert.Equal("This is step  80", StepShown(form))
                        ' Every value above 10 means every cell has been chosen by step 80.
                        Assert.All(FullGrid(form, 80).Cast(Of Integer)(), Sub(v) Assert.True(v > 10))
                    End Using
                End Sub)
    End Sub

    <Fact>
    Sub HelpButtonWritesTheEmbeddedHelpPdf()
        Using form = ShowNew()
            ' Snapshotting the existing files lets Except pick out only the one this press writes.
            ' Single then fails if none or several appeared.
            Dim before = Directory.GetFiles(Path.GetTempPath(), "*sudoku.pdf")
            Try
                Press(form, "Button1")
            Catch ex As ComponentModel.Win32Exception
                ' Mono cannot hand the written file to the desktop's opener.
            End Try
            Dim help = File.ReadAllText(Directory.GetFiles(Path.GetTempPath(), "*sudoku.pdf").Except(before).Single())
            Assert.StartsWith("%PDF", help)
            Assert.Contains("generate RANDOM sudoku", help)
        End Using
    End Sub

    <Fact>
    Sub PrintButtonPrintsOnTheDefaultPrinter()
        ' The CUPS-PDF printer writes each job to ~/PDF.
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' The count is 0 until the printer creates the folder.
        Dim printed = Function() If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf").Length, 0)
        Dim before = printed()
        Using form = ShowNew()
            Press(form, "Button3")
            ' The page shows the grid wherever the window stands: its thick lines at 100, 280, 460
            ' and 640 on the page.
            form.Location = New Drawing.Point(150, 200)
            ' The wait and DoEvents let the move take effect before the page is rendered from the
            ' window's position.
            Threading.Thread.Sleep(500)
            Application.DoEvents()
            Using page As New Drawing.Bitmap(700, 700), pageGraphics = Drawing.Graphics.FromImage(page)
                ' The PrintPage handler is invoked directly with a Graphics drawn onto a 700×700
                ' bitmap, and the sender is passed as Nothing.
                GetType(Windowsform2.Form1).GetMethod("MyDoc_PrintPage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Nothing, New Drawing.Printing.PrintPageEventArgs(pageGraphics, Nothing, Nothing, Nothing)})
                For Each x In {100, 280, 460, 640}
                    ' Brightness below 0.3 at y = 370 means a dark pixel where a thick line should
                    ' cross.
                    Assert.True(page.GetPixel(x, 370).GetBrightness() < 0.3, $"no grid line at {x}")
                Next
            End Using
        End Using
        Dim waited = 0
        ' Printing finishes asynchronously, so the folder is polled once a second for up to 60
        ' seconds.
        While printed() = before AndAlso waited < 60
            Threading.Thread.Sleep(1000)
            waited += 1
        End While
        Assert.Equal(before + 1, printed())
    End Sub
End Class
