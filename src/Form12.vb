''' <summary>
''' 浏览资料: every product in a read-only grid.
''' </summary>
Public Class Form12
    Inherits System.Windows.Forms.Form

    Friend DataGrid1 As New DataGrid With {.Dock = DockStyle.Fill, .ReadOnly = True}

    Public Shared ReadOnly Property DefInstance As Form12
        Get
            Return My.Forms.Form12
        End Get
    End Property

    Public Sub New()
        ' The grid binds to Form1's own DataSet11 and its table, so it lists the rows already held
        ' in memory there instead of reading the database again.
        DataGrid1.SetDataBinding(Form1.DefInstance.DataSet11, "tybj")
        Controls.Add(DataGrid1)
        ClientSize = New Size(780, 400)
        Text = "浏览资料"
    End Sub
End Class
