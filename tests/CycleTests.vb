Public Class CycleTests
    Private Shared Function Lines(ByVal text As String) As String()
        Return text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Sub CyclesStoreShowAndDisplayTheReadings()
        ' Scale A reads on COM4 and displays on COM5, scale B on COM6 and COM7.
        NewDatabase({New Object() {"Vaha A", 4, 5}, New Object() {"Vaha B", 6, 7}})
        StartDevice(4, "2.5", "3")
        StartDevice(6, "1.25", "7")
        StartDevice(5)
        StartDevice(7)
        Dim listed As New List(Of String)
        Dim shown As New List(Of String)
        Dim printed = RunProgram(Sub(screen)
                                     Cycle(screen)
                                     Cycle(screen)
                                     listed = screen.ListBox1.Items.Cast(Of String).ToList()
                                     For Each item As ListViewItem In screen.ListView1.Items
                                         shown.Add(item.SubItems(1).Text & "|" & item.SubItems(3).Text & "|" & item.SubItems(4).Text)
                                     Next
                                 End Sub)
        Assert.Empty(Boxes)
        Assert.Equal({"|Vaha A|2.5", "|Vaha B|1.25", "|Vaha A|3", "|Vaha B|7"}, Stored())
        ' Last reading and hourly sum per scale: A gives 2.5 + 3 = 5.5, B gives 1.25 + 7 = 8.25.
        Assert.Equal({"  Vaha A: 3", "H Vaha A: 5.5", "  Vaha B: 7", "H Vaha B: 8.25"}, listed)
        Assert.Equal({"|Vaha B|7", "|Vaha A|3", "|Vaha B|1,25", "|Vaha A|2,5"}, shown)
        ' Each display gets its scale's running sum once per cycle: 2.5, then 5.5.
        Assert.Equal({"ST,GS,     2,5kg", "ST,GS,     5,5kg"}, Lines(printed(5)))
        Assert.Equal({"ST,GS,    1,25kg", "ST,GS,    8,25kg"}, Lines(printed(7)))
    End Sub

    <Fact>
    Sub AScaleThatCannotBeReadKeepsItsValuesAndTheOthersAreRead()
        ' Nothing listens on COM8, COM10 never answers, ComPort 0 is not read; no display is set.
        NewDatabase({New Object() {"Vaha A", 8, 0}, New Object() {"Vaha B", 6, 0}, New Object() {"Vaha C", 10, 0}, New Object() {"Vaha D", 0, 0}})
        StartDevice(6, "4")
        StartDevice(10)
        RunProgram(Sub(screen) Cycle(screen))
        ' COM8 fails to open and COM10 sends nothing, one box each; A and C store 0, while B is
        ' still read.
        Assert.Equal({"Nelze otevřít com port.", "Nebyla přijata žádná data."}, Boxes)
        Assert.Equal({"|Vaha A|0", "|Vaha B|4", "|Vaha C|0", "|Vaha D|0"}, Stored())
    End Sub

    <Fact>
    Sub TheDisplayGetsTheSignAndAtMostSevenCharacters()
        NewDatabase({New Object() {"Vaha A", 0, 9}})
        StartDevice(9)
        Dim printed = RunProgram(Sub(screen)
                                     Private_(screen, "naDisplay", 9, "-3")
                                     ' Eight characters, one more than seven, so this frame is not
                                     ' sent and no box is shown.
                                     Private_(screen, "naDisplay", 9, "12345,75")
                                 End Sub)
        Assert.Equal({"ST,GS,-      3kg"}, Lines(printed(9)))
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Sub TheHourStoresTheSumsOnceAndStartsThemAgain()
        NewDatabase({New Object() {"Vaha A", 4, 5}, New Object() {"Vaha B", 6, 0}})
        StartDevice(4, "2.5", "3")
        StartDevice(6, "1", "2", "4")
        StartDevice(5)
        Dim beforeHour As New List(Of String)
        Dim printed = RunProgram(Sub(screen)
                                     Cycle(screen)
                                     Cycle(screen)
                                     beforeHour = Stored()
                                     Private_(screen, "nextHourly", Now.Hour)
                                     ' A second tick in the same hour stores nothing more, so the
                                     ' sums go in once.
                                     Private_(screen, "Timer1_Tick", screen, EventArgs.Empty)
                                     Private_(screen, "Timer1_Tick", screen, EventArgs.Empty)
                                     Cycle(screen)
                                 End Sub)
        Assert.Equal({"|Vaha A|2.5", "|Vaha B|1", "|Vaha A|3", "|Vaha B|2"}, beforeHour)
        ' The hourly rows carry the sums 2.5 + 3 and 1 + 2; the next cycle then reads 3 (A stays
        ' on its last weight) and 4.
        Assert.Equal(beforeHour.Concat({"H|Vaha A|5.5", "H|Vaha B|3", "|Vaha A|3", "|Vaha B|4"}), Stored())
        Assert.Equal({"ST,GS,     2,5kg", "ST,GS,     5,5kg", "ST,GS,       3kg"}, Lines(printed(5)))
    End Sub
End Class
