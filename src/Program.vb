''' <summary>
''' Opens a plain window holding one vazeni screen and runs the message loop until that window
''' closes.
''' </summary>
Module Program
    ' The Access database lies beside the program.
    Friend ConnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SyneVel.mdb")

    Sub Main()
        Dim okno As New Form
        Dim obrazovka As New vazeni
        okno.Text = "SyneVel"
        ' Sized before docking, so the window opens at the screen's designed size.
        okno.ClientSize = obrazovka.Size
        obrazovka.Dock = DockStyle.Fill
        okno.Controls.Add(obrazovka)
        Application.Run(okno)
    End Sub
End Module
