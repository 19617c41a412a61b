''' <summary>
''' 联系方式设置: the contact details in config.xml, printed on every sheet.
''' </summary>
Public Class Form13
    Inherits System.Windows.Forms.Form

    Friend TextBoxes As New List(Of TextBox)
    Friend WithEvents Button1 As New Button With {.Text = "保存"}

    Public Shared ReadOnly Property DefInstance As Form13
        Get
            Return My.Forms.Form13
        End Get
    End Property

    Public Sub New()
        Controls.Add(Button1)
        Text = "联系方式设置"
    End Sub

    Private Sub Form13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Form1.DefInstance
            ' Reloads the settings file into Form1's shared doc, rootnode and intNum, the same
            ' fields Form1 reads when it draws a sheet, so this form and Button1_Click below work
            ' on one document.
            .doc.Load(.strPathConfig)
            .rootnode = .doc.DocumentElement
            .intNum = .rootnode.ChildNodes.Count - 1
            ' There is one label and text box for each child of the root, set 30 pixels apart;
            ' child 2's box sits at y 70, and every child needs at least two attributes.
            For i As Integer = 0 To .intNum
                Dim item = .rootnode.ChildNodes(i)
                Controls.Add(New Label With {.Text = item.Attributes(0).Value, .Location = New Point(10, 13 + 30 * i), .Width = 70})
                TextBoxes.Add(New TextBox With {.Text = item.Attributes(1).Value, .Location = New Point(80, 10 + 30 * i), .Width = 200})
            Next
            Controls.AddRange(TextBoxes.ToArray)
            ' The button goes one row below the last box; with eight children it sits at y 250.
            Button1.Location = New Point(80, 10 + 30 * TextBoxes.Count)
            ClientSize = New Size(290, 45 + 30 * TextBoxes.Count)
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Form1.DefInstance
            ' Boxes are written back by index, so this relies on intNum and TextBoxes still
            ' matching the children read in Form13_Load; the whole document is then saved to the
            ' same path.
            For i As Integer = 0 To .intNum
                .rootnode.ChildNodes(i).Attributes(1).Value = TextBoxes(i).Text
            Next
            .doc.Save(.strPathConfig)
        End With
        MsgBox("联系方式已保存！")
    End Sub
End Class
