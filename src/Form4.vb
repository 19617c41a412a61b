''' <summary>
''' 套打设置: how far the printed sheet is moved right and down.
''' </summary>
Public Class Form4
    Inherits System.Windows.Forms.Form

    Friend TextBox1 As New TextBox With {.Location = New Point(80, 10)}
    Friend TextBox2 As New TextBox With {.Location = New Point(80, 40)}
    Friend WithEvents Button1 As New Button With {.Text = "保存", .Location = New Point(80, 70)}

    Public Shared ReadOnly Property DefInstance As Form4
        Get
            Return My.Forms.Form4
        End Get
    End Property

    Public Sub New()
        Controls.AddRange({New Label With {.Text = "左边距", .Location = New Point(10, 13), .Width = 70}, TextBox1,
                           New Label With {.Text = "上边距", .Location = New Point(10, 43), .Width = 70}, TextBox2, Button1})
        AcceptButton = Button1
        ClientSize = New Size(200, 100)
        Text = "套打设置"
    End Sub

    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both offsets live in VB's per-user settings store under 通用商品报价系统 and 套打; while nothing
        ' has been saved yet, each box shows 0.
        TextBox1.Text = GetSetting("通用商品报价系统", "套打", "左边距", "0")
        TextBox2.Text = GetSetting("通用商品报价系统", "套打", "上边距", "0")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The text is stored just as typed; Form7 converts it with CSng on every printed page, so
        ' a value that is not a number throws there rather than here.
        SaveSetting("通用商品报价系统", "套打", "左边距", TextBox1.Text)
        SaveSetting("通用商品报价系统", "套打", "上边距", TextBox2.Text)
        MsgBox("设置已保存！")
    End Sub
End Class
