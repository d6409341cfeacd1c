Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the program as its users do: its data file beside it, its Main, the device stand-ins on
' the ports, and whatever dialog it opens answered here.
Module Harness
    ' The texts of the message boxes shown during the last run.
    Friend ReadOnly Boxes As New List(Of String)
    ' Answers a dialog other than a message box; when unset, such a dialog is closed.
    Friend Answer As Action(Of Form)
    Private ReadOnly Devices As New Dictionary(Of Integer, Diagnostics.Process)
    Private ReadOnly DataFile As String = ConnStr.Substring(ConnStr.IndexOf("Data Source=") + 12)

    Private Function Connect() As SqliteConnection
        Dim spojeni As New SqliteConnection("Data Source=" & DataFile)
        spojeni.Open()
        Return spojeni
    End Function

    ' A new data file from the program's schema, with the scales (Popis, ComPort, Zobrazovani)
    ' and as many records as asked for, one a minute, the last the newest.
    Sub NewDatabase(ByVal scales As Object()(), Optional ByVal records As Integer = 0)
        IO.File.Delete(DataFile)
        Execute(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        For i As Integer = 0 To scales.Length - 1
            Execute("insert into vahy values (?, ?, ?, ?)", i + 1, scales(i)(0), scales(i)(1), scales(i)(2))
        Next
        For i As Integer = 1 To records
            Execute("insert into vazeni (dt, tv, vh, vsum) values (?, '', ?, ?)", New Date(2026, 1, 1).AddMinutes(i), "Vaha " & i, i)
        Next
    End Sub

    Sub Execute(ByVal sql As String, ParamArray values As Object())
        Using spojeni As SqliteConnection = Connect(), prikaz As New SqliteCommand(sql, spojeni)
            For Each value As Object In values
                prikaz.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            prikaz.ExecuteNonQuery()
        End Using
    End Sub

    ' The rows of vazeni as "tv|vh|vsum", in the order stored.
    Function Stored() As List(Of String)
        Dim rows As New List(Of String)
        Using spojeni As SqliteConnection = Connect(), prikaz As New SqliteCommand("select tv, vh, vsum from vazeni order by id", spojeni)
            Dim data As SqliteDataReader = prikaz.ExecuteReader()
            Do While data.Read()
                rows.Add(data.GetString(0) & "|" & data.GetString(1) & "|" & data.GetDouble(2).ToString(Globalization.CultureInfo.InvariantCulture))
            Loop
        End Using
        Return rows
    End Function

    ' Starts the device stand-in on COM<n>: a scale when weights are given, else a display.
    Sub StartDevice(ByVal n As Integer, ParamArray weights As String())
        Dim info As New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Vaha.exe") & """ " & n & " " & String.Join(" ", weights))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Devices(n) = Diagnostics.Process.Start(info)
        Devices(n).StandardOutput.ReadLine()
    End Sub

    ' Calls a private member of the screen, or sets a private field when a value is given.
    Function Private_(ByVal screen As vazeni, ByVal name As String, ParamArray args As Object()) As Object
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim field = GetType(vazeni).GetField(name, flags)
        If field IsNot Nothing Then
            field.SetValue(screen, args(0))
            Return Nothing
        End If
        Return GetType(vazeni).GetMethod(name, flags).Invoke(screen, args)
    End Function

    ' Makes the next check due and runs the timer's tick, as the clock would.
    Sub Cycle(ByVal screen As vazeni)
        Private_(screen, "nextMinutes", Now.AddSeconds(-1))
        Private_(screen, "Timer1_Tick", screen, EventArgs.Empty)
    End Sub

    ' Runs the program's Main; once its window (a plain Form) stands alone, job gets the screen
    ' (Nothing when it has gone) and the window is closed. Returns what each display printed.
    Function RunProgram(ByVal job As Action(Of vazeni)) As Dictionary(Of Integer, String)
        Dim failure As Exception = Nothing
        Dim answered As New HashSet(Of Form)
        Boxes.Clear()
        Dim dialogs As New Timer With {.Interval = 100}
        AddHandler dialogs.Tick, Sub()
                                     For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If dialog.GetType() Is GetType(Form) OrElse Not dialog.Visible OrElse Not answered.Add(dialog) Then Continue For
                                         If dialog.GetType().Name = "MessageBoxForm" Then
                                             Boxes.Add(CStr(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)))
                                             dialog.Close()
                                         ElseIf Answer IsNot Nothing Then
                                             Answer(dialog)
                                         Else
                                             dialog.Close()
                                         End If
                                     Next
                                 End Sub
        Dim start As New Timer With {.Interval = 200}
        AddHandler start.Tick, Sub()
                                   Dim window As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType() Is GetType(Form))
                                   If Application.OpenForms.Count > 1 OrElse window Is Nothing OrElse Not window.Visible Then Return
                                   start.Stop()
                                   Try
                                       job(window.Controls.OfType(Of vazeni).FirstOrDefault())
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   window.Close()
                               End Sub
        dialogs.Start()
        start.Start()
        Try
            Program.Main()
        Finally
            dialogs.Dispose()
            start.Dispose()
            Answer = Nothing
        End Try
        Dim printed As New Dictionary(Of Integer, String)
        ' Time for the displays to print the last frames they got.
        Threading.Thread.Sleep(500)
        For Each device In Devices
            If Not device.Value.HasExited Then device.Value.Kill()
            device.Value.WaitForExit()
            printed(device.Key) = device.Value.StandardOutput.ReadToEnd()
        Next
        Devices.Clear()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Return printed
    End Function
End Module
