''' <summary>
''' Drives the screen's buttons through the harness: the overview dialog, the RTF and semicolon
''' exports through a save dialog, and cancelling both. Each test builds a fresh data file with one
''' scale and numbered records, sets Answer to handle whatever dialog opens, then checks the
''' dialog's list or the written file.
''' </summary>
Public Class ButtonTests
    ''' <summary>
    ''' The dates NewDatabase gives records 3, 2 and 1 (one a minute from midnight), newest first,
    ''' formatted in the current culture as the program writes them.
    ''' </summary>
    Private Shared ReadOnly Dates As String() = {New Date(2026, 1, 1, 0, 3, 0).ToString, New Date(2026, 1, 1, 0, 2, 0).ToString, New Date(2026, 1, 1, 0, 1, 0).ToString}

    ' Types the file name into the save dialog and presses its Save button.
    Private Shared Sub SaveAs(ByVal dialog As Form, ByVal file As String)
        Dim walk As Func(Of Control, IEnumerable(Of Control)) = Nothing
        walk = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(walk(k)))
        ' The file-name box is the first plain, editable ComboBox in a depth-first walk of the
        ' dialog's controls; the exact type check skips subclasses.
        Dim name As ComboBox = walk(dialog).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        name.Text = file
        dialog.AcceptButton.PerformClick()
    End Sub

    <Fact>
    Sub PrehledListsEveryRecordNewestFirst()
        NewDatabase({New Object() {"Vaha A", 0, 0}}, 120)
        Dim ids As New List(Of String)
        Dim back As Boolean
        Answer = Sub(dialog)
                     ids = DirectCast(dialog, prehled).ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(3).Text).ToList()
                     dialog.Close()
                 End Sub
        RunProgram(Sub(screen)
                       screen.Button6.PerformClick()
                       ' True only if the screen is still visible and the dialog has gone, leaving
                       ' the main window alone.
                       back = screen.Visible AndAlso Application.OpenForms.Count = 1
                   End Sub)
        Assert.Equal(120, ids.Count)
        Assert.Equal({"120|Vaha 120", "119|Vaha 119"}, ids.Take(2))
        Assert.Equal("1|Vaha 1", ids.Last())
        Assert.True(back)
    End Sub

    <Fact>
    Sub ExportRtfWritesTheProtocol()
        NewDatabase({New Object() {"Vaha A", 0, 0}}, 3)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "protokol.rtf")
        IO.File.Delete(file)
        Answer = Sub(dialog) SaveAs(dialog, file)
        RunProgram(Sub(screen) screen.Button3.PerformClick())
        Assert.StartsWith("{\rtf", IO.File.ReadAllText(file))
        Dim rtf As New RichTextBox
        rtf.LoadFile(file)
        ' Mono's RichTextBox writes the letters beyond Latin-1 (ž, č, ě, š) wrongly: the test reads
        ' the rest.
        Assert.StartsWith("Protokol vá", rtf.Text)
        For i As Integer = 0 To 2
            ' For i = 0 this is record 3: the date padded to 20, the name padded to 20 and the
            ' weight 3 right-aligned in 8, as one whole line.
            Assert.Contains(vbLf & "    | " & Dates(i).PadRight(20) & " | " & ("Vaha " & 3 - i).PadRight(20) & " | " & CStr(3 - i).PadLeft(8) & vbLf, rtf.Text)
        Next
        Assert.Contains("no dne: ", rtf.Text)
    End Sub

    <Fact>
    Sub ExportExcelWritesSemicolonLines()
        NewDatabase({New Object() {"Vaha A", 0, 0}}, 3)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "protokol.csv")
        IO.File.Delete(file)
        Answer = Sub(dialog) SaveAs(dialog, file)
        RunProgram(Sub(screen) screen.Button2.PerformClick())
        ' Each data line has an empty first field and no trailing semicolon, unlike the header;
        ' the rows run newest first.
        Assert.Equal({"Typ;Datum a čas         ;Váha                ;Hmotnost;", ";" & Dates(0) & ";Vaha 3;3", ";" & Dates(1) & ";Vaha 2;2", ";" & Dates(2) & ";Vaha 1;1"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Sub CancelledExportsWriteNothing()
        NewDatabase({New Object() {"Vaha A", 0, 0}}, 3)
        Dim before As String() = IO.Directory.GetFiles(Environment.CurrentDirectory)
        Dim cancelled As Integer = 0
        Answer = Sub(dialog)
                     cancelled += 1
                     dialog.CancelButton.PerformClick()
                 End Sub
        RunProgram(Sub(screen)
                       screen.Button3.PerformClick()
                       screen.Button2.PerformClick()
                   End Sub)
        Assert.Equal(2, cancelled)
        Assert.Equal(before, IO.Directory.GetFiles(Environment.CurrentDirectory))
    End Sub
End Class
