<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class vazeni
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.vahaname = New System.Windows.Forms.Label()
        Me.ComWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Button2 = New SyneVel.tools.Button()
        Me.Button3 = New SyneVel.tools.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ID = New System.Windows.Forms.ColumnHeader()
        Me.Typ = New System.Windows.Forms.ColumnHeader()
        Me.dt = New System.Windows.Forms.ColumnHeader()
        Me.popis = New System.Windows.Forms.ColumnHeader()
        Me.sum = New System.Windows.Forms.ColumnHeader()
        Me.status = New System.Windows.Forms.Label()
        Me.Button6 = New SyneVel.tools.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.Font = New System.Drawing.Font("Lucida Console", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 19
        Me.ListBox1.Location = New System.Drawing.Point(3, 31)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(247, 346)
        Me.ListBox1.TabIndex = 0
        '
        'vahaname
        '
        Me.vahaname.AutoSize = True
        Me.vahaname.BackColor = System.Drawing.Color.Transparent
        Me.vahaname.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.vahaname.Location = New System.Drawing.Point(5, 7)
        Me.vahaname.Name = "vahaname"
        Me.vahaname.Size = New System.Drawing.Size(45, 18)
        Me.vahaname.TabIndex = 1
        Me.vahaname.Text = "Váha"
        '
        'ComWorker1
        '
        Me.ComWorker1.WorkerReportsProgress = True
        Me.ComWorker1.WorkerSupportsCancellation = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(637, 421)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 40)
        Me.Button2.TabIndex = 42
        Me.Button2.Text = "Export Excel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(508, 421)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(112, 40)
        Me.Button3.TabIndex = 43
        Me.Button3.Text = "Export RTF"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Typ, Me.dt, Me.popis, Me.sum})
        Me.ListView1.Font = New System.Drawing.Font("Lucida Console", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(270, 102)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(479, 275)
        Me.ListView1.TabIndex = 45
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ID
        '
        Me.ID.Text = "ID"
        Me.ID.Width = 0
        '
        'Typ
        '
        Me.Typ.Text = "Typ"
        Me.Typ.Width = 38
        '
        'dt
        '
        Me.dt.Text = "Datum a čas"
        Me.dt.Width = 160
        '
        'popis
        '
        Me.popis.Text = "Váha"
        Me.popis.Width = 140
        '
        'sum
        '
        Me.sum.Text = "Hmotnost"
        Me.sum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.sum.Width = 100
        '
        'status
        '
        Me.status.Location = New System.Drawing.Point(270, 31)
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(479, 65)
        Me.status.TabIndex = 51
        Me.status.Text = "Status"
        '
        'Button6
        '
        Me.Button6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(378, 421)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(112, 40)
        Me.Button6.TabIndex = 52
        Me.Button6.Text = "Přehled"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'vazeni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.status)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.vahaname)
        Me.Controls.Add(Me.ListBox1)
        Me.Name = "vazeni"
        Me.Size = New System.Drawing.Size(767, 500)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents vahaname As System.Windows.Forms.Label
    Friend WithEvents ComWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Button2 As tools.Button
    Friend WithEvents Button3 As tools.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ID As System.Windows.Forms.ColumnHeader
    Friend WithEvents dt As System.Windows.Forms.ColumnHeader
    Friend WithEvents sum As System.Windows.Forms.ColumnHeader
    Friend WithEvents status As System.Windows.Forms.Label
    Friend WithEvents Button6 As tools.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Typ As System.Windows.Forms.ColumnHeader
    Friend WithEvents popis As System.Windows.Forms.ColumnHeader

End Class
