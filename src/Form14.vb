''' <summary>
''' 还原数据: copies a backup over tybj.MDB and shows its products.
''' </summary>
Public Class Form14
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As New Button With {.Text = "选择备份文件", .Location = New Point(10, 10), .Width = 150}
    Friend OpenFileDialog1 As New OpenFileDialog With {.Title = "资料还原", .Filter = "MDB (*.mdb)|*.mdb|All Files (*.*)|*.*"}

    Public Shared ReadOnly Property DefInstance As Form14
        Get
            Return My.Forms.Form14
        End Get
    End Property

    Public Sub New()
        Controls.Add(Button1)
        ClientSize = New Size(170, 45)
        Text = "还原数据"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The chosen backup replaces tybj.MDB in the startup folder, and only then is Form1's
            ' FillData called; an exception from FileCopy skips FillData and the success message.
            FileCopy(OpenFileDialog1.FileName, Application.StartupPath & "/tybj.MDB")
            Form1.DefInstance.FillData()
            MsgBox("资料还原成功！")
        End If
    End Sub
End Class
