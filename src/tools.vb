Namespace tools
    ' The screen's flat buttons; the designer sets only a Button's own properties on them.
    Public Class Button
        Inherits System.Windows.Forms.Button
    End Class
End Namespace
