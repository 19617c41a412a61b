Imports System.Linq
Public Class FormsTests
    <Fact>
    Sub QueryShowsTheFirstProductHoldingTheTextOrSaysNoneDoes()
        Dim main = Start("螺丝刀", "扳手")
        ' The product gets a picture 40 wide, so the width checked below shows that the query
        ' loaded the picture along with the name.
        Picture("扳手")
        Click(4)
        Dim query = Form2.DefInstance
        query.TextBox1.Text = "扳"
        Click(query.Button1)
        Assert.Equal("扳手", main.TextBox2.Text)
        Assert.Equal(40, main.PictureBox1.Image.Width)
        query.TextBox1.Text = "锤"
        ' A failed search shows one message and leaves the product already on display unchanged.
        Click(query.Button1, "")
        Assert.Equal({"没有找到该商品！"}, Said)
        Assert.Equal("扳手", main.TextBox2.Text)
    End Sub

    <Fact>
    Sub BrowseListsEveryProductReadOnly()
        Start("螺丝刀", "扳手").MenuItem37.PerformClick()
        Dim grid = Form12.DefInstance.DataGrid1
        Assert.True(grid.ReadOnly)
        ' The row count comes from the grid's binding manager, because DataGrid gives no row count
        ' of its own.
        Assert.Equal(2, grid.BindingContext(grid.DataSource, grid.DataMember).Count)
        ' Row 1 holds the second product, and its name is in column 2.
        Assert.Equal("扳手", grid(1, 2))
    End Sub

    <Fact>
    Sub RestoreShowsTheBackupsProducts()
        Dim backup = Path.Combine(Path.GetTempPath, "restore.MDB")
        ' The database is filled with 扳手 and copied as the backup, then filled again with 螺丝刀, so
        ' the tree can only show 扳手 if the restore worked.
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

Public Class PrintTests
    <Fact>
    Sub OffsetsAreKeptAndShownAgain()
        ' A value from 10 to 69 that depends on the clock is unlikely to match a setting left from
        ' an earlier run, so the check shows a fresh save.
        Dim left = CStr(Now.Second + 10)
        Start("扳手")
        Click(6)
        Form4.DefInstance.TextBox1.Text = left
        Form4.DefInstance.TextBox2.Text = "30"
        Click(Form4.DefInstance.Button1, "")
        Assert.Equal({"设置已保存！"}, Said)
        ' The form is closed and opened again, so the values must be read back from the saved
        ' settings.
        Form4.DefInstance.Close()
        Click(6)
        Assert.Equal(left, Form4.DefInstance.TextBox1.Text)
        Assert.Equal("30", Form4.DefInstance.TextBox2.Text)
    End Sub

    <Fact>
    Sub PreviewAndPrintPutEachSheetOnAPageMovedByTheOffsets()
        Dim main = Start("螺丝刀", "扳手")
        main.TreeView2.Nodes(0).Checked = True
        main.TreeView2.Nodes(1).Checked = True
        ' The same application and section names as the form's saved settings set a left offset of
        ' 40 and a top offset of 20.
        SaveSetting("通用商品报价系统", "套打", "左边距", "40")
        SaveSetting("通用商品报价系统", "套打", "上边距", "20")
        Click(5)
        Dim form = Form7.DefInstance
        Assert.Equal(2, form.ListBox1.Items.Count)
        Click(form.Button1, "")
        Assert.Equal(1, Said.Count)
        Assert.Equal(2, form.page)
        ' A preview controller captures each page as an image, and the real controller is put back
        ' for the second print.
        Dim printer = form.PrintDocument1.PrintController, preview As New Drawing.Printing.PreviewPrintController
        form.PrintDocument1.PrintController = preview
        Click(form.Button2)
        form.PrintDocument1.PrintController = printer
        Dim page = CType(preview.GetPreviewPageInfo()(1).Image, Drawing.Bitmap)
        ' ToArgb of -1 is opaque white: the pixel just above and left of the offsets stays blank,
        ' while the one just inside is drawn.
        Assert.Equal(-1, page.GetPixel(39, 19).ToArgb)
        Assert.NotEqual(-1, page.GetPixel(41, 21).ToArgb)
        Dim folder = Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF")
        Dim before = folder.GetFiles().Length
        Click(form.Button2)
        ' The printer's output is polled for up to 100 × 100 ms. "/Count 2" in the newest PDF
        ' means its page tree holds two pages.
        For wait = 1 To 100
            Threading.Thread.Sleep(100)
            If folder.GetFiles().Length > before AndAlso File.ReadAllText(folder.GetFiles().OrderBy(Function(f) f.LastWriteTime).Last.FullName).Contains("/Count 2") Then Return
        Next
        Assert.Fail("No PDF of two pages came out.")
    End Sub
End Class

Public Class SettingsAndHelpTests
    <Fact>
    Sub ContactsAreShownAndSavedForTheNextSheet()
        Dim main = Start("扳手")
        main.MenuItem26.PerformClick()
        ' Now.Ticks makes the name unique to each run.
        Dim name = "五金" & Now.Ticks
        Form13.DefInstance.TextBoxes(0).Text = name
        Click(Form13.DefInstance.Button1, "")
        Assert.Equal({"联系方式已保存！"}, Said)
        Form13.DefInstance.Close()
        main.MenuItem26.PerformClick()
        Assert.Equal(8, Form13.DefInstance.TextBoxes.Count)
        Assert.Equal(name, Form13.DefInstance.TextBoxes(0).Text)
        ' Clearing rootnode makes the checking below build it again, so the saved contact name
        ' must appear in its first child.
        main.rootnode = Nothing
        main.TreeView2.Nodes(0).Checked = True
        Assert.Equal(name, main.rootnode.ChildNodes(0).Attributes(1).Value)
    End Sub

    <Fact>
    Sub AboutShowsTheNameAndVersion()
        Start().MenuItem45.PerformClick()
        Assert.Equal("通用商品报价系统" & vbCrLf & "版本 1.0.0.0", Form17.DefInstance.Controls(0).Text)
    End Sub

    <Fact>
    Sub HelpRunsTheViewerOnTheHelpFile()
        Dim start As New ProcessStartInfo("mono", """" & Here & "/tests.exe"" help") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Here}
        ' The stubs folder is put first on PATH, so the stub hh.exe is found before any other, and
        ' its output names the help file it was given.
        start.EnvironmentVariables("PATH") = Here & "/../../../../stubs:" & start.EnvironmentVariables("PATH")
        Using child = Process.Start(start)
            ' ReadToEnd returns only when the child has closed its output, so the run is over
            ' before the text is checked.
            Assert.Equal("hh.exe: help.chm is there", child.StandardOutput.ReadToEnd().Trim())
        End Using
    End Sub
End Class
