Imports System.Linq
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    ''' <summary>
    ''' Reads only the top-level nodes of TreeView2, in display order, so the tests can compare the
    ''' product list as a plain array.
    ''' </summary>
    Shared Function Tree(main As Form1) As String()
        Return main.TreeView2.Nodes.Cast(Of TreeNode).Select(Function(node) node.Text).ToArray
    End Function

    <Fact>
    Sub StartShowsTheFirstProductAndTheTreeListsEveryProduct()
        Dim main = Start("螺丝刀", "扳手")
        Assert.Equal("螺丝刀", main.TextBox2.Text)
        Assert.Equal({"螺丝刀", "扳手"}, Tree(main))
    End Sub

    <Fact>
    Sub AddSavesTheProductAndItsPictureAndItCanBeModifiedAndDeletedInTheSameRun()
        Dim main = Start("扳手")
        ' The picture is copied into the temp folder so it starts outside cptp, and the copy kept
        ' there can later be compared with it byte for byte.
        Dim picked = Path.Combine(Path.GetTempPath, "picked.jpg")
        File.Copy(Here & "/cptp/wu.jpg", picked, True)
        ' With no answers given, Answering fails the test if this click leaves any answer unused.
        Click(0)
        main.TextBox2.Text = "锤子"
        ' The file name is typed into the dialog that opens and accepted, so the picture is chosen
        ' as a user would choose it.
        Click(main.PictureBox1, picked)
        Click(3, "")
        Assert.Equal({"数据成功更新"}, Said)
        Dim saved = CStr(Sql("SELECT 图片 FROM tybj WHERE 商品名称 = '锤子'").Rows(0)(0))
        ' A "/" is added back because GetDirectoryName drops the trailing separator.
        Assert.Equal(Here & "/cptp/", Path.GetDirectoryName(saved) & "/")
        Assert.Equal(File.ReadAllBytes(picked), File.ReadAllBytes(saved))
        main.FillData()
        Assert.Equal({"扳手", "锤子"}, Tree(main))

        main.TreeView2.SelectedNode = main.TreeView2.Nodes(1)
        main.MenuItem40.PerformClick()
        main.TextBox9.Text = "3"
        Click(3, "")
        Assert.Equal("3", Sql("SELECT 数量 FROM tybj WHERE 商品名称 = '锤子'").Rows(0)(0))
        Assert.True(File.Exists(saved))
        Click(2, "")
        Assert.Equal(0, Sql("SELECT * FROM tybj WHERE 商品名称 = '锤子'").Rows.Count)
        Assert.False(File.Exists(saved))
    End Sub

    <Fact>
    Sub UpdateSavesOnlyAfterModify()
        Dim main = Start("扳手")
        main.TextBox3.Text = "20cm"
        Click(3, "")
        Assert.Equal({"只有添加、修改状态才能更新数据！"}, Said)
        ' DBNull shows that the refused update wrote nothing.
        Assert.Equal(DBNull.Value, Sql("SELECT 规格型号 FROM tybj").Rows(0)(0))
        Click(1)
        Click(3, "")
        Assert.Equal({"数据成功更新"}, Said)
        Assert.Equal("20cm", Sql("SELECT 规格型号 FROM tybj").Rows(0)(0))
    End Sub

    <Fact>
    Sub DeleteRemovesTheRowAndItsPicture()
        Dim main = Start("螺丝刀", "扳手")
        Dim picture = Ui.Picture("螺丝刀")
        ' Picture width: 40 is the image made by Ui.Picture; the 200-wide image after deleting is
        ' what the form shows in its place.
        Assert.Equal(40, main.PictureBox1.Image.Width)
        Click(2, "")
        Assert.Equal({"您确定要删除当前的资料吗？"}, Said)
        Assert.False(File.Exists(picture))
        Assert.Equal(200, main.PictureBox1.Image.Width)
        main.FillData()
        Assert.Equal({"扳手"}, Tree(main))
    End Sub

    <Fact>
    Sub TreeShowsTheSelectedProductAndCheckingWritesItsSheet()
        Dim main = Start("螺丝刀", "扳手")
        main.TreeView2.SelectedNode = main.TreeView2.Nodes(1)
        Assert.Equal("扳手", main.TextBox2.Text)
        ' Start empties yj first, so the file existing here can only come from checking the node.
        Dim sheet = Here & "/yj/螺丝刀.jpg"
        main.TreeView2.Nodes(0).Checked = True
        Using image = Drawing.Image.FromFile(sheet)
            Assert.Equal(New Drawing.Size(780, 580), image.Size)
        End Using
        main.TreeView2.Nodes(0).Checked = False
        Assert.False(File.Exists(sheet))
    End Sub

    <Fact>
    Sub BackupCopiesTheDatabaseWhereTheDialogSays()
        Start("扳手")
        Dim backup = Path.Combine(Path.GetTempPath, "backup.MDB")
        File.Delete(backup)
        ' Two dialogs open in turn: the path is typed into the file dialog, and "" closes the
        ' success message.
        Click(7, backup, "")
        Assert.Equal({"资料备份", "资料备份成功！"}, Said)
        Assert.Equal(File.ReadAllBytes(Here & "/tybj.MDB"), File.ReadAllBytes(backup))
    End Sub

    <Theory, InlineData("9"), InlineData("close")>
    Sub ExitAndClosingTheWindowEndTheProgram(how As String)
        ' Program.Main returns 1 when the program's entry point comes back normally, so exit code
        ' 0 shows that button 9 or closing the window ended the process itself.
        Using child = Process.Start(New ProcessStartInfo("mono", """" & Here & "/tests.exe"" " & how) With {.UseShellExecute = False})
            Assert.True(child.WaitForExit(60000))
            Assert.Equal(0, child.ExitCode)
        End Using
    End Sub
End Class
