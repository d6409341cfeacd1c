' Polls serial-port scales on a timer, keeps a per-scale running sum, writes readings to the
' vazeni table and lists the newest rows. Load fills vahy from the vahy table and starts a
' one-second timer. Every five minutes, VemVahu reads each scale into its minVaha slot and adds it
' to hodVaha. SaveData then inserts one row per scale and clears minVaha, and naDisplay sends each
' hourly sum to a display port. When the clock reaches the next hour, SaveData(True) stores
' hodVaha as "H" rows and clears it; the two buttons export the listed rows to RTF or CSV.
Imports System.IO.Ports
Friend Class vazeni
    Dim ComVaha As Integer = 4
    Dim sproto As Integer = 0
    Dim RunWorker As Boolean = True
    Dim isNacteno As Boolean = False
    ''' <summary>
    ''' Set while a poll runs so that a tick arriving during the poll does nothing; MsgBox calls
    ''' inside the poll run a message loop, so the timer keeps ticking.
    ''' </summary>
    Dim isProgres As Boolean = False
    Dim DataRec As String = ""
    ''' <summary>
    ''' Hour of day (0-23) at which the next hourly save happens, not a full time; loaded at 14:37
    ''' it is 15.
    ''' </summary>
    Dim nextHourly As Integer
    ''' <summary>
    ''' Full date and time after which the next scale poll starts.
    ''' </summary>
    Dim nextMinutes As Date
    ''' <summary>
    ''' Each element is an ArrayList of six values in the order of vahyVeta, so rows are read and
    ''' rebuilt by those indexes.
    ''' </summary>
    Dim vahy As New ArrayList
    Const TickHr As Integer = 1
    Const TickMin As Integer = 5
    Private Sub vazeni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A load error also returns the number of rows read so far, so the form closes only when
        ' that count is zero.
        If nacistvahy() = 0 Then
            MsgBox("Nejsou nadefinovány žádne váhy. Prosím v nastavení je nadefinujte.", MsgBoxStyle.Critical, "Chyba")
            Me.Dispose()
        Else
            ListBox1.Items.Clear()
            LoadData()
            nextHourly = DateAdd(DateInterval.Hour, TickHr, Now).Hour
            nextMinutes = DateAdd(DateInterval.Minute, TickMin, Now)
            ' Minutes are not zero-padded, so a check due at 14:05 shows as 14:5.
            status.Text = "Příští kontrola v: " & nextMinutes.Hour & ":" & nextMinutes.Minute
            Timer1.Interval = 1000
            Timer1.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns the number of scale rows loaded; columns 0-3 must be integer, text, integer, integer
    ''' or that row's read fails and the loop stops.
    ''' </summary>
    Private  Function nacistvahy() As Integer
            Dim returnint As Integer = 0
            ' Starts a new list so that calling this again does not add duplicate scales.
            vahy = New ArrayList
            Dim myConn As New OleDb.OleDbConnection(ConnStr)
            Dim myCommand As New OleDb.OleDbCommand("Select * FROM vahy", myConn)
            Try
                myConn.Open()
                Try
                    Dim myData As OleDb.OleDbDataReader = myCommand.ExecuteReader()
                    Do While myData.Read()
                        Dim myvaha As New ArrayList
                        myvaha.Add(myData.GetInt32(0))      '0 ID
                        myvaha.Add(myData.GetString(1))     '1 Popis
                        myvaha.Add(myData.GetInt32(2))      '2 ComPort
                        myvaha.Add(myData.GetInt32(3))      '3 Zobrazovani
                        myvaha.Add(0)                       '4 MinVaha
                        myvaha.Add(0)                       '5 hodVaha
                        vahy.Add(myvaha)
                        returnint = returnint + 1
                    Loop
                    myData.Close()
                Catch e As Exception
                    MsgBox(e.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
                End Try
                ' Reached only when the inner block finishes or handles its error; a failure to
                ' open goes straight to the outer handler.
                myConn.Close()
                myConn.Dispose()
            Catch ex As Exception
                'tady to chytne pri chybe a neuzavre db
                MsgBox(ex.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
            End Try
            Return returnint
    End Function
    ''' <summary>
    ''' Indexes into each row of vahy; ComDisp holds the display port number read from the fourth
    ''' column.
    ''' </summary>
    Enum vahyVeta As Integer
        ID = 0
        Popis = 1
        ComPort = 2
        ComDisp = 3
        minVaha = 4
        hodVaha = 5
    End Enum
    
    Private Sub vazeni_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim  Color1 As Color = Color.FromArgb(80, Color.Teal)
        Dim  Color2 As Color = Color.FromArgb(40, Color.PowderBlue)
        Dim LGBrush As New System.Drawing.Drawing2D.LinearGradientBrush _
        (ClientRectangle, Color1, Color2, _
        System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal)
        ' The colours are semi-transparent, so the gradient lies over the form's own background
        ' colour.
        e.Graphics.FillRectangle(LGBrush, ClientRectangle)
        LGBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds every row of vahy and inserts one database row per scale. With isHod it saves
    ''' hodVaha as type "H" and resets hodVaha; without it, it saves minVaha with an empty type and
    ''' resets minVaha.
    ''' </summary>
    Private Sub SaveData(Optional ByVal isHod As Boolean = False)
        Dim sqlcommands As New ArrayList
        Dim nyni As Date = DateTime.Now
        ' Drops the milliseconds so that all rows of one batch share the same whole-second time.
        Dim mytime As Date = New Date(nyni.Year, nyni.Month, nyni.Day, nyni.Hour, nyni.Minute, nyni.Second)
        Dim myArray As New ArrayList
        ListBox1.BeginUpdate()
        ListBox1.Items.Clear()
        For Each myvaha As ArrayList In vahy
            Dim myItem As New ArrayList
            myItem.Add(myvaha(vahyVeta.ID))
            myItem.Add(myvaha(vahyVeta.Popis))
            myItem.Add(myvaha(vahyVeta.ComPort))
            myItem.Add(myvaha(vahyVeta.ComDisp))
            If isHod Then
                myItem.Add(myvaha(vahyVeta.minVaha))
                myItem.Add(0)
                ' Example: hodVaha 32.5 gives the row (time, "H", name, 32.5), and the rebuilt row
                ' then carries hodVaha 0.
                sqlcommands.Add(New Object() {mytime, "H", myvaha(vahyVeta.Popis), myvaha(vahyVeta.hodVaha)})
            Else
                myItem.Add(0)
                myItem.Add(myvaha(vahyVeta.hodVaha))
                sqlcommands.Add(New Object() {mytime, "", myvaha(vahyVeta.Popis), myvaha(vahyVeta.minVaha)})
            End If
            ' The list shows the values from before the reset, because it reads the old row;
            ' commas become dots for display.
            ListBox1.Items.Add("  " & myvaha(vahyVeta.Popis) & ": " & myvaha(vahyVeta.minVaha).ToString.Replace(",", "."))
            ListBox1.Items.Add("H " & myvaha(vahyVeta.Popis) & ": " & myvaha(vahyVeta.hodVaha).ToString.Replace(",", "."))
            myArray.Add(myItem)
        Next
        ListBox1.EndUpdate()
        ' The new list replaces vahy only after the loop, so the loop never walks a list that is
        ' being changed.
        vahy = myArray
        'SAVE TO DB
        Dim myConn As New OleDb.OleDbConnection(ConnStr)
        Try
            myConn.Open()
            For Each sqlvalues As Object() In sqlcommands
                ' OleDb binds "?" placeholders by position, so the parameters must be added in the
                ' column order of the insert.
                Dim prikaz As New OleDb.OleDbCommand("insert into vazeni (dt, tv, vh, vsum) values (?, ?, ?, ?)", myConn)
                prikaz.Parameters.Add("@dt", OleDb.OleDbType.Date).Value = sqlvalues(0)
                prikaz.Parameters.Add("@tv", OleDb.OleDbType.VarWChar).Value = sqlvalues(1)
                prikaz.Parameters.Add("@vh", OleDb.OleDbType.VarWChar).Value = sqlvalues(2)
                prikaz.Parameters.Add("@vsum", OleDb.OleDbType.Double).Value = CDbl(sqlvalues(3))
                prikaz.ExecuteNonQuery()
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
        Finally
            myConn.Close()
            myConn.Dispose()
        End Try
        ' Reloads the list so that the rows just inserted appear at the top.
        LoadData()
    End Sub
    Private  Sub LoadData()
            Dim myConn As New OleDb.OleDbConnection(ConnStr)
            ' Newest 100 rows by id. The columns are read as id, dt, tv, vh, vsum and then
            ' reordered so that the sub-items are id, type, time, scale, weight.
            Dim myCommand As New OleDb.OleDbCommand("Select top 100 * FROM vazeni order by id desc", myConn)
            Dim myITEMS As New ArrayList
            Try
                myConn.Open()
                Try
                    Dim myData As OleDb.OleDbDataReader = myCommand.ExecuteReader()
                    Do While myData.Read()
                        Dim myITEM(4) As String
                        myITEM(0) = myData.GetInt32(0).ToString()
                        myITEM(1) = myData.GetString(2)
                        myITEM(2) = myData.GetDateTime(1).ToString
                        myITEM(3) = myData.GetString(3)
                        myITEM(4) = myData.GetDouble(4).ToString
                        myITEMS.Add(New ListViewItem(myITEM))
                    Loop
                    ' The list is cleared only after every row has been read, so a read error
                    ' leaves the earlier contents showing.
                    ListView1.Items.Clear()
                    ListView1.BeginUpdate()
                    ListView1.Items.AddRange(CType(myITEMS.ToArray(GetType(ListViewItem)), ListViewItem()))
                    ListView1.EndUpdate()
                    myData.Close()
                Catch e As Exception
                    MsgBox(e.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
                End Try
                myConn.Close()
                myConn.Dispose()
            Catch ex As Exception
                'tady to chytne pri chybe a neuzavre db
                MsgBox(ex.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
            End Try
	End Sub
    Private Sub vazeni_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim mydialog As New SaveFileDialog
        mydialog.Filter = "RTF Dokument|*.rtf"
        mydialog.Title = "Uložit dokument"
        mydialog.ShowDialog()
        Dim exportdata As String = "Protokol vážení" & vbCr & vbCr
        ' A cancelled dialog leaves FileName empty, and nothing is written.
        If Not mydialog.FileName = "" Then
            exportdata = exportdata & "Typ | "
            exportdata = exportdata & "Datum a čas".PadRight(20) & " | "
            exportdata = exportdata & "Váha".PadRight(20) & " | "
            exportdata = exportdata & "Hmotnost".PadRight(8) & " | " & vbCrLf
            ' Columns are padded to fixed widths and use a monospaced font, so the rows line up
            ' under the 62-dash rule.
            exportdata = exportdata & "".PadLeft(62, "-"c) & vbCrLf
            For n As Integer = 0 To ListView1.Items.Count - 1
                ' Sub-items 1-4 are type, time, scale and weight; the id in sub-item 0 is not
                ' exported.
                exportdata = exportdata & ListView1.Items(n).SubItems(1).Text.PadRight(3) & " | "
                exportdata = exportdata & ListView1.Items(n).SubItems(2).Text.PadRight(20) & " | "
                exportdata = exportdata & ListView1.Items(n).SubItems(3).Text.PadRight(20) & " | "
                exportdata = exportdata & ListView1.Items(n).SubItems(4).Text.PadLeft(8) & vbCrLf
            Next
            exportdata = exportdata & vbCrLf & "Tištěno dne: " & Now.ToString & vbCrLf & vbCrLf
            Dim rtfDokument As New RichTextBox
            rtfDokument.AppendText(exportdata)
            rtfDokument.Font = New Font("Lucida Console", 9)
            rtfDokument.SaveFile(mydialog.FileName)
            rtfDokument.Dispose()
        End If
    End Sub

    Private  Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim mydialog As New SaveFileDialog
        mydialog.Filter = "CSV Dokument|*.csv"
        mydialog.Title = "Uložit dokument"
        mydialog.ShowDialog()
        Dim exportdata As String = ""
        If Not mydialog.FileName = "" Then
            exportdata = exportdata & "Typ" & ";"
            ' The header fields keep their padding spaces, but the data fields are written
            ' unpadded.
            exportdata = exportdata & "Datum a čas".PadRight(20) & ";"
            exportdata = exportdata & "Váha".PadRight(20) & ";"
            exportdata = exportdata & "Hmotnost".PadRight(8) & ";" & vbCrLf
            For n As Integer = 0 To ListView1.Items.Count - 1
                ' Values are written as the list shows them, so the weights use the current
                ' culture's number format.
                exportdata = exportdata & ListView1.Items(n).SubItems(1).Text & ";"
                exportdata = exportdata & ListView1.Items(n).SubItems(2).Text & ";"
                exportdata = exportdata & ListView1.Items(n).SubItems(3).Text & ";"
                exportdata = exportdata & ListView1.Items(n).SubItems(4).Text & vbCrLf
            Next
            ' A StreamWriter built from a path writes UTF-8, so the Czech header text keeps its
            ' accented characters.
            Dim objWriter As New System.IO.StreamWriter(mydialog.FileName)
            objWriter.Write(exportdata)
            objWriter.Close()
        End If
    End Sub

    Private  Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim myform As New prehled
        myform.ShowDialog()
    End Sub

    Private  Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' At the hour the running sums are stored as "H" rows and start again from 0.
        If Now.Hour = nextHourly Then
            ' Computed again from Now, so the hour wraps: a save at 23:00 sets the next one to
            ' hour 0.
            nextHourly = DateAdd(DateInterval.Hour, TickHr, Now).Hour
            SaveData(True)
        End If
        ' Tick-based, so a poll starts on the first tick after nextMinutes, not at that exact
        ' second.
        If Now > nextMinutes Then
            If Not isProgres Then
                isProgres = True
                status.Text = "Kontrola hmotnosti..."
                For Each myvaha As ArrayList In vahy
                    status.Text = status.Text & vbCrLf & Now.ToString & " | Kontrola " & myvaha(vahyVeta.Popis)
                    ' VemVahu replaces vahy on each call, but this loop keeps walking the list it
                    ' started with. Updates still carry over because VemVahu matches rows by ID in
                    ' the current list.
                    VemVahu(myvaha)
                Next
                ' Writes this poll's readings as regular rows and clears minVaha; hodVaha keeps
                ' growing until the hourly save.
                SaveData()
                For Each myvaha As ArrayList In vahy
                    ' The hourly sum is turned into text for the display.
                    naDisplay(myvaha(vahyVeta.ComDisp), myvaha(vahyVeta.hodVaha))
                Next
                ' Counted from the end of the poll, so the time a poll takes pushes the next one
                ' later.
                nextMinutes = DateAdd(DateInterval.Minute, TickMin, Now)
                status.Text = status.Text & vbCrLf & "Příští kontrola v: " & nextMinutes.Hour & ":" & nextMinutes.Minute
                isProgres = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the template "ST,GS,ZXXXXXXXkg": Z becomes the sign and the seven X's become the
    ''' value, right-aligned. Example: "-125" gives "ST,GS,-    125kg".
    ''' </summary>
    Private Sub naDisplay(ByVal port As Integer, ByVal retezec As String)
        Dim myretezec As String = "ST,GS,ZXXXXXXXkg"
        ' The length is checked before any minus is removed, so an eight-character value such as
        ' "-1234567" is not sent at all.
        If retezec.Length > 7 Then Exit Sub
        Try
            ' The text is compared as a number; if it is not numeric the error is ignored and the
            ' Z stays in the output.
            If retezec < 0 Then
                myretezec = myretezec.Replace("Z", "-")
                retezec = retezec.Replace("-", "")
            Else
                myretezec = myretezec.Replace("Z", " ")
            End If
        Catch ex As Exception

        End Try
        retezec = retezec.PadLeft(7, " "c)
        myretezec = myretezec.Replace("XXXXXXX", retezec)
        ' A port number of 0 or below means the scale has no display, and nothing is sent.
        If port > 0 Then
            Dim SP As New SerialPort("COM" & port)
            SP.BaudRate = 9600
            SP.StopBits = StopBits.One
            SP.Parity = Parity.None
            SP.Handshake = Handshake.None
            Try
                SP.Open()
                For i As Integer = 0 To 550
                    SP.Write(myretezec & vbCrLf)
                Next
                SP.Close()
            Catch ex As Exception
                MsgBox("Nelze otevřít com port.", MsgBoxStyle.Critical, "Chyba")
            Finally
                SP.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads one scale and, on success, sets that scale's minVaha to the reading and adds the
    ''' reading to its hodVaha. On failure it leaves the sums unchanged.
    ''' </summary>
    Private  Sub VemVahu(ByVal myvaha As ArrayList)


        ' A port of 0 or below skips the scale, so its values stay as they are.
        Dim port As Integer = myvaha(vahyVeta.ComPort)
        If port > 0 Then
            Dim SP As New SerialPort("COM" & port)
            Dim retezec As String = ""
            SP.BaudRate = 9600
            SP.StopBits = StopBits.One
            SP.Parity = Parity.None
            SP.Handshake = Handshake.None
            Try
                SP.ReadBufferSize = 32

                SP.Open()
                ' Old bytes are discarded so that the first reply read belongs to this request.
                SP.DiscardInBuffer()
                SP.DiscardOutBuffer()
                Threading.Thread.Sleep(300)
                Dim pokusy As Integer = 0
                isNacteno = False
                Do While Not isNacteno
                    ' Chr(5) is the ENQ control character; the scale is
                    ' expected to answer with ACK (6), after which DC1 (17) requests the reading.
                    SP.Write(Chr(5))
                    Threading.Thread.Sleep(200)
                    retezec = SP.ReadExisting
                    If Not retezec = "" Then
                        ' Only the first character is tested, so the ACK must be the first byte
                        ' received.
                        If Asc(retezec) = 6 Then
                            SP.Write(Chr(17))
                            Threading.Thread.Sleep(100)
                            retezec = SP.ReadExisting
                            Threading.Thread.Sleep(50)
                            If Not retezec = "" Then
                                Try
                                    ' After SOH and STX are removed, the code drops the last three
                                    ' characters, then the first, then the last two, then all
                                    ' spaces. A reply of length L keeps L-6 characters starting
                                    ' from its second.
                                    retezec = retezec.Replace(Chr(1), "")
                                    retezec = retezec.Replace(Chr(2), "")
                                    retezec = retezec.Substring(0, retezec.Length - 3)
                                    retezec = retezec.Substring(1)
                                    retezec = retezec.Substring(0, retezec.Length - 2).Replace(" ", "")
                                    isNacteno = True
                                    Exit Do
                                Catch ex As Exception
                                    ' A reply shorter than six characters makes Substring fail;
                                    ' that attempt is treated as failed and the loop asks again.
                                    retezec = ""
                                End Try
                            End If
                        End If
                    End If
                    pokusy = pokusy + 1
                    ' Success leaves the loop before this count, so failures stop after the
                    ' eleventh attempt, each taking at least 200 ms.
                    If pokusy > 10 Then
                        retezec = ""
                        Exit Do
                    End If
                Loop

                SP.DiscardInBuffer()
                SP.DiscardOutBuffer()
                SP.Close()
                ' An empty result also comes from a six-character reply, which trims down to
                ' nothing.
                If retezec = "" Then
                    MsgBox("Nebyla přijata žádná data.", MsgBoxStyle.Critical, "Chyba")
                Else
                    Dim hodnota As Double = 0
                    Try
                        ' Dots become commas before CDbl, which uses the current culture, so this
                        ' parses in a comma-decimal culture; text that is not a number gives 0.
                        hodnota = CDbl(retezec.Trim.Replace(".", ","))
                    Catch ex As Exception
                        hodnota = 0
                    End Try
                    Dim myitem As New ArrayList
                    Dim myArray As New ArrayList
                    For Each rec As ArrayList In vahy
                        myitem = New ArrayList
                        myitem.Add(rec(vahyVeta.ID))
                        myitem.Add(rec(vahyVeta.Popis))
                        myitem.Add(rec(vahyVeta.ComPort))
                        myitem.Add(rec(vahyVeta.ComDisp))
                        ' Example: a reading of 2.5 on a scale with hodVaha 30 gives minVaha 2.5
                        ' and hodVaha 32.5, while other scales are copied unchanged.
                        If rec(vahyVeta.ID) = myvaha(vahyVeta.ID) Then
                            myitem.Add(hodnota)
                            myitem.Add(rec(vahyVeta.hodVaha) + hodnota)
                        Else
                            myitem.Add(rec(vahyVeta.minVaha))
                            myitem.Add(rec(vahyVeta.hodVaha))
                        End If
                        myArray.Add(myitem)
                    Next
                    vahy = myArray
                End If
            Catch ex As Exception
                ' Any error in this block, not only a failure to open the port, shows the same
                ' port message.
                MsgBox("Nelze otevřít com port.", MsgBoxStyle.Critical, "Chyba")
            Finally
                SP.Dispose()
            End Try
        End If
    End Sub
    Private  Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Saves the current readings as regular rows and clears minVaha, the same way the end of a
        ' timer poll does.
        SaveData()
    End Sub
End Class
