''' <summary>
''' 关于
''' </summary>
Public Class Form17
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form17
        Get
            Return My.Forms.Form17
        End Get
    End Property

    Public Sub New()
        ' The version line is read from the assembly through My.Application.Info, so it follows
        ' the build rather than any text written here.
        Controls.Add(New Label With {.Text = "通用商品报价系统" & vbCrLf & "版本 " & My.Application.Info.Version.ToString, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        ClientSize = New Size(240, 90)
        Text = "关于"
    End Sub
End Class
