''' <summary>
''' 查询资料: shows in Form1 the first product whose 商品名称 holds the text typed.
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend TextBox1 As New TextBox With {.Location = New Point(10, 12), .Width = 180}
    Friend WithEvents Button1 As New Button With {.Text = "查询", .Location = New Point(200, 10)}

    Public Shared ReadOnly Property DefInstance As Form2
        Get
            Return My.Forms.Form2
        End Get
    End Property

    Public Sub New()
        Controls.AddRange({TextBox1, Button1})
        AcceptButton = Button1
        ClientSize = New Size(290, 45)
        Text = "查询资料"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' This is the CurrencyManager Form1 binds its fields through, so setting Position here
        ' moves Form1's own current row.
        With CType(Form1.DefInstance.BindingContext(Form1.DefInstance.DataSet11, "tybj"), CurrencyManager)
            For i As Integer = 0 To .Count - 1
                ' An empty search text makes InStr return 1, so it matches row 0; a null 商品名称
                ' becomes an empty string through ToString and matches only that empty search.
                If InStr(.List(i)("商品名称").ToString, TextBox1.Text) > 0 Then
                    .Position = i
                    Form1.DefInstance.jth()
                    Exit Sub
                End If
            Next
        End With
        MsgBox("没有找到该商品！")
    End Sub
End Class
