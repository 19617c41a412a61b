Public Class FormsTests
    <Fact>
    Sub QueryShowsTheFirstProductHoldingTheTextOrSaysNoneDoes()
        Dim main = Start("螺丝刀", "扳手")
        Dim picture = Here & "/cptp/query.jpg"
        Using small As New Drawing.Bitmap(40, 30)
            small.Save(picture)
        End Using
        Sql("UPDATE tybj SET 图片 = ? WHERE 商品名称 = '扳手'", picture)
        main.FillData()
        Click(4)
        Dim query = Form2.DefInstance
        query.TextBox1.Text = "扳"
        Click(query.Button1)
        Assert.Equal("扳手", main.TextBox2.Text)
        Assert.Equal(40, main.PictureBox1.Image.Width)
        query.TextBox1.Text = "锤"
        Click(query.Button1, "")
        Assert.Equal({"没有找到该商品！"}, Said)
        Assert.Equal("扳手", main.TextBox2.Text)
    End Sub

    <Fact>
    Sub BrowseListsEveryProductReadOnly()
        Start("螺丝刀", "扳手").MenuItem37.PerformClick()
        Dim grid = Form12.DefInstance.DataGrid1
        Assert.True(grid.ReadOnly)
        Assert.Equal(2, grid.BindingContext(grid.DataSource, grid.DataMember).Count)
        Assert.Equal("扳手", grid(1, 2))
    End Sub

    <Fact>
    Sub RestoreShowsTheBackupsProducts()
        Dim backup = Path.Combine(Path.GetTempPath, "restore.MDB")
        Start("扳手")
        File.Copy(Here & "/tybj.MDB", backup, True)
        Dim main = Start("螺丝刀")
        Click(8)
        Click(Form14.DefInstance.Button1, backup, "")
        Assert.Equal({"资料还原", "资料还原成功！"}, Said)
        Assert.Equal("扳手", main.TreeView2.Nodes(0).Text)
        Assert.Equal("扳手", Sql("SELECT 商品名称 FROM tybj").Rows(0)(0))
    End Sub
End Class
