''' <summary>
''' Checks the screen as it starts: the stored records it lists, the status line naming the next
''' check, the running timer, the cap of 100 listed records, and the message box and departure of
''' the screen when no scale is defined.
''' </summary>
Public Class StartTests
    Private ReadOnly TwoScales As Object()() = {New Object() {"Vaha A", 4, 5}, New Object() {"Vaha B", 6, 7}}

    <Fact>
    Sub StartShowsTheStoredRecordsNewestFirst()
        NewDatabase(TwoScales, 3)
        Dim rows As New List(Of String)
        Dim status As String = ""
        Dim timer As Boolean
        Dim due As Date
        RunProgram(Sub(screen)
                       For Each item As ListViewItem In screen.ListView1.Items
                           rows.Add(String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Select(Function(s) s.Text)))
                       Next
                       status = screen.status.Text
                       timer = screen.Timer1.Enabled
                       ' The status should name the time five minutes from the start, taken here
                       ' as the nearest moment after loading.
                       due = Now.AddMinutes(5)
                   End Sub)
        Assert.Equal({"|" & New Date(2026, 1, 1, 0, 3, 0).ToString & "|Vaha 3|3", "|" & New Date(2026, 1, 1, 0, 2, 0).ToString & "|Vaha 2|2", "|" & New Date(2026, 1, 1, 0, 1, 0).ToString & "|Vaha 1|1"}, rows)
        ' The screen loaded a moment before the job ran.
        Dim at As Func(Of Date, String) = Function(d) "Příští kontrola v: " & d.Hour & ":" & d.Minute
        Assert.Contains(status, {at(due), at(due.AddSeconds(-2))})
        Assert.True(timer)
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Sub OnlyTheNewest100AreListed()
        NewDatabase(TwoScales, 120)
        Dim ids As New List(Of String)
        RunProgram(Sub(screen) ids = screen.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList())
        Assert.Equal(100, ids.Count)
        Assert.Equal("120", ids(0))
        ' 120 records are listed newest first and cut at 100, so the ids run from 120 down to 21.
        Assert.Equal("21", ids(99))
    End Sub

    <Fact>
    Sub WithNoScaleTheScreenSaysSoAndGoes()
        NewDatabase({})
        Dim screen As vazeni = New vazeni
        RunProgram(Sub(s) screen = s)
        Assert.Equal({"Nejsou nadefinovány žádne váhy. Prosím v nastavení je nadefinujte."}, Boxes.Distinct())
        ' Nothing means the window no longer held a screen when the job ran.
        Assert.Null(screen)
    End Sub
End Class
