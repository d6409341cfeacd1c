''' <summary>
''' Lists the stored weighings when the form loads, reading them in one query into a batch of list
''' rows; a failed read and a failed connection are each reported in a message box instead of being
''' thrown.
''' </summary>
Friend Class prehled
    Private Sub prehled_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every record of the vazeni table, newest first, in the columns of the screen's list.
        Dim myConn As New OleDb.OleDbConnection(ConnStr)
        Dim myCommand As New OleDb.OleDbCommand("Select * FROM vazeni order by id desc", myConn)
        Dim myITEMS As New ArrayList
        Try
            myConn.Open()
            Try
                Dim myData As OleDb.OleDbDataReader = myCommand.ExecuteReader()
                Do While myData.Read()
                    ' Five cells: index 0 becomes the item text and 1 to 4 its subitems; the
                    ' reader's columns 2 and 1 are swapped, so the date sits third.
                    Dim myITEM(4) As String
                    myITEM(0) = myData.GetInt32(0).ToString()
                    myITEM(1) = myData.GetString(2)
                    myITEM(2) = myData.GetDateTime(1).ToString
                    myITEM(3) = myData.GetString(3)
                    myITEM(4) = myData.GetDouble(4).ToString
                    myITEMS.Add(New ListViewItem(myITEM))
                Loop
                ListView1.BeginUpdate()
                ListView1.Items.AddRange(CType(myITEMS.ToArray(GetType(ListViewItem)), ListViewItem()))
                ListView1.EndUpdate()
                myData.Close()
            Catch ex As Exception
                MsgBox(ex.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
            End Try
            myConn.Close()
            myConn.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & vbCr & vbCr & Environment.StackTrace, MsgBoxStyle.Critical, "Chyba")
        End Try
    End Sub
End Class
