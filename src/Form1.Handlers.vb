' Handles the main form's toolbar, menu and tree-view events for the "tybj" rows of DataSet11,
' which are navigated through the form's BindingContext and written back with OleDbDataAdapter1.
' Toolbar buttons add, edit, delete and commit the current row, open other forms, and back up
' tybj.MDB. The add and edit buttons set the tj and xg flags, and the commit button reads and then
' clears them, so a commit only saves after one of those buttons. Selecting or checking a tree
' node moves the binding position to the row whose TextBox2 matches the node text and calls jth.
' Checking a node also renders a quotation image from the bound text boxes, the picture and an XML
' config file, and unchecking it deletes that image.
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports System.String
Imports System.Configuration.Install
Imports System.Data.OleDb
Imports System.Windows
Imports System.Messaging
Imports System.Environment
Imports System.DirectoryServices
Imports System.Xml
Imports System.Web.HttpUtility

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the text of the selected root node, built character by character in
    ''' TreeView2_AfterSelect and then matched against TextBox2.
    ''' </summary>
    Dim ljjs As String '点击根节点得到的路径
    ''' <summary>
    ''' Add-mode flag: set to 1 by toolbar button 0, read by the commit button, and reset to 0 after
    ''' every commit attempt.
    ''' </summary>
    Dim tj As Integer
    ''' <summary>
    ''' Edit-mode flag: set by toolbar button 1 or MenuItem40 and cleared together with tj by the
    ''' commit button.
    ''' </summary>
    Dim xg As Integer
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Reloaded from strPathConfig each time a quotation image is drawn; the first eight children
    ''' of rootnode supply the title and footer text.
    ''' </summary>
    Public doc As XmlDocument
    Public rootnode As XmlElement
    Public strPathConfig As String
    ''' <summary>
    ''' Set to the index of rootnode's last child whenever the config is reloaded.
    ''' </summary>
    Public intNum As Short

#End Region

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox33 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents OleDbDataAdapter1 As System.Data.OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Dispatches on the button's position in ToolBar1.Buttons rather than on the button object, so
    ''' reordering the buttons changes which action runs.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0 '添加资料
                tj = 1
                ' AddNew appends a blank row and makes it current; tj = 1 tells the commit button
                ' to copy a chosen image for it.
                BindingContext(DataSet11, "tybj").AddNew()
                ' The old image is disposed before being replaced, so the file it was loaded from
                ' is released.
                PictureBox1.Image.Dispose()
                PictureBox1.Image = Image.FromFile(System.Windows.Forms.Application.StartupPath + "/cptp/wu.jpg")
            Case 1 '修改资料
                xg = 1
            Case 2 '删除资料
                Try
                    If MsgBox("您确定要删除当前的资料吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                        ' The picture is disposed first so that the image file it may hold open
                        ' can be deleted on the next line.
                        PictureBox1.Image.Dispose()
                        ' Dir$ returns an empty string for a missing file, so Kill only runs when
                        ' TextBox33 names an existing file.
                        If (VB.Dir$(TextBox33.Text) <> "") And (TextBox33.Text <> "") Then Kill(TextBox33.Text)  '删除图片
                        ' The row is removed only when the table has rows; with none, the edit is
                        ' still ended and Update still runs.
                        If BindingContext(DataSet11, "tybj").Count > 0 Then
                            BindingContext(DataSet11, "tybj").RemoveAt(BindingContext(DataSet11, "tybj").Position)
                        End If
                        ' Ending the edit before Update makes the adapter send the removal to the
                        ' database; jth then runs on whatever row becomes current.
                        BindingContext(DataSet11, "tybj").EndCurrentEdit()
                        OleDbDataAdapter1.Update(DataSet11, "tybj")
                        jth()
                    Else : Exit Sub
                    End If
                Catch s As Exception
                    ' Any exception from the file deletion, the row removal or the adapter update
                    ' ends up here.
                    MsgBox("删除时出错！请关闭本程序，重新运行本程序，然后执行删除命令！")
                End Try
            Case 3 '更新资料
                If tj = 1 Then
                    ' A copy is made only when a file was picked through OpenFileDialog1;
                    ' otherwise only the field edits are saved.
                    If OpenFileDialog1.FileName <> "" Then

                        Dim str As String
                        '此路径不能合成文件，所以要把文件名中的非法字符删除
                        str = System.Windows.Forms.Application.StartupPath & "/cptp/" + AllDelStr(AllDelStr(AllDelStr(AllDelStr(CStr(Date.Now), "-"), ":"), " "), "/") + ".jpg"

                        VB.FileSystem.FileCopy(OpenFileDialog1.FileName, str)

                        ' The previous image file is deleted, and TextBox33 then holds the path of
                        ' the new copy.
                        If (VB.Dir$(TextBox33.Text) <> "") And (TextBox33.Text <> "") Then Kill(TextBox33.Text)  '删除图片
                        TextBox33.Text = str
                    End If
                    BindingContext(DataSet11, "tybj").EndCurrentEdit()
                    OleDbDataAdapter1.Update(DataSet11, "tybj")
                    ' Clearing FileName after saving means a later commit with no new pick skips
                    ' the copy.
                    OpenFileDialog1.Dispose()
                    OpenFileDialog1.FileName = ""
                    MsgBox("数据成功更新")
                Else
                    ' Edit mode follows the same copy, replace and save sequence as add mode.
                    If xg = 1 Then
                        If OpenFileDialog1.FileName <> "" Then

                            Dim str As String
                            '此路径不能合成文件，所以要把文件名中的非法字符删除
                            str = System.Windows.Forms.Application.StartupPath + "/cptp/" + AllDelStr(AllDelStr(AllDelStr(AllDelStr(CStr(Date.Now), "-"), ":"), " "), "/") & ".jpg"

                            VB.FileSystem.FileCopy(OpenFileDialog1.FileName, str)

                            If (VB.Dir$(TextBox33.Text) <> "") And (TextBox33.Text <> "") Then Kill(TextBox33.Text)  '删除图片
                            TextBox33.Text = str
                        End If
                        BindingContext(DataSet11, "tybj").EndCurrentEdit()
                        OleDbDataAdapter1.Update(DataSet11, "tybj")
                        OpenFileDialog1.Dispose()
                        OpenFileDialog1.FileName = ""
                        MsgBox("数据成功更新")
                    Else
                        ' Neither add nor edit mode is active, so nothing is written.
                        MsgBox("只有添加、修改状态才能更新数据！")
                    End If
                End If
                ' Both flags are cleared on every commit path, so each add or edit allows exactly
                ' one commit.
                tj = 0
                xg = 0
            Case 4  '查询资料
                ' Buttons 4, 5, 6 and 8 only open other forms through their DefInstance.
                Form2.DefInstance.Show()
            Case 5 '打印资料
                Form7.DefInstance.Show()
            Case 6 '套打设置
                Form4.DefInstance.Show()
            Case 7 '备份数据
                Try
                    SaveFileDialog1.Title = "资料备份"
                    SaveFileDialog1.Filter = "MDB (*.mdb)|*.mdb|All Files (*.*)|*.*"
                    SaveFileDialog1.FileName = "tybj.MDB"
                    If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                        ' The backup is a plain file copy of tybj.MDB from the startup directory;
                        ' cancelling the dialog does nothing, and any copy error shows the failure
                        ' message.
                        FileCopy(System.Windows.Forms.Application.StartupPath & "\tybj.MDB", SaveFileDialog1.FileName)
                        MsgBox("资料备份成功！")
                    End If
                Catch s As Exception
                    MsgBox("资料备份失败！")
                End Try
            Case 8 '还原数据
                Form14.DefInstance.Show()
            ' End terminates the process at once, without further form events.
            Case 9 '退出
                End
        End Select
    End Sub

    Private Sub MenuItem37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem37.Click
        ' Any error raised while showing Form12 jumps to L0 and is ignored.
        On Error GoTo L0
        Form12.DefInstance.Show()
        Exit Sub
L0:
    End Sub

    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        Form7.DefInstance.Show()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OleDbConnection2_InfoMessage(ByVal sender As System.Object, ByVal e As System.Data.OleDb.OleDbInfoMessageEventArgs)

    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click

    End Sub

    Private Sub MenuItem26_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Form13.DefInstance.Show()
    End Sub

    Private Sub MenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        Form14.DefInstance.Show()
    End Sub

    Private Sub MenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        ' Enters edit mode exactly as toolbar button 1 does.
        xg = 1
    End Sub


    Private Sub TreeView2_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        ljjs = ""
        Dim s As String = TreeView2.SelectedNode.FullPath '得到所选节点的完整路径名
        Dim i, strlen As Integer
        strlen = Len(s) '所选节点的完整路径名的长度
        Dim S1 As String '当前处理的字符
        Dim sjjs As String '路径名称的子集
        ' The scan stops at the first "\", so for a child node such as A\B it calls zcx and
        ' returns; a root node A leaves ljjs = "A".
        For i = 1 To strlen
            S1 = Mid(s, i, 1) '每次提取出路径名称中的一个字符
            If S1 = "\" Then
                Call zcx()
                Exit Sub
            End If
            ljjs = ljjs & S1 '把当前字符和已存在的字符合成，否则下一个循环将只得到一个字符
        Next
        Dim myCount As Integer

        ' Linear search from the first row: each row is made current in turn, and TextBox2, which
        ' shows that row's value, is compared case-insensitively with ljjs.
        DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Position = 0
        For myCount = 0 To DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Count
            sjjs = ljjs
            ' On a match the row stays current, jth runs, and the search stops.
            If String.Compare(sjjs, DefInstance.TextBox2.Text, True) = 0 Then
                DefInstance.jth()
                Exit For
            End If
            DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Position += 1
        Next
    End Sub

    Private Sub TreeView2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView2.Click

    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem42.Click
        ' Starts hh.exe with help.chm, both resolved relative to the current directory.
        Shell("hh.exe help.chm", AppWinStyle.NormalFocus)
    End Sub


    ''' <summary>
    ''' BeforeCheck fires before the state flips, so Checked = True here means the node is being
    ''' unchecked and its saved image in yj is deleted.
    ''' </summary>
    Private Sub TreeView2_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView2.BeforeCheck
        If e.Node.Checked = True Then
            Kill(Application.StartupPath & "\yj\" & e.Node.Text & ".jpg")
        End If
        ' The node is about to be checked: its row is found by name as in AfterSelect, and then
        ' the quotation image is drawn.
        If e.Node.Checked = False Then
            Dim myCount As Integer
            Dim sjjs As String

            DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Position = 0
            For myCount = 0 To DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Count
                ' sjjs is set on the first pass, which always runs because the loop starts at 0;
                ' the node text later names the saved file.
                sjjs = e.Node.Text

                If String.Compare(sjjs, DefInstance.TextBox2.Text, True) = 0 Then
                    DefInstance.jth()
                    Exit For
                End If
                DefInstance.BindingContext(DefInstance.DataSet11, "tybj").Position += 1
            Next
            ' A pen width of 0 draws one-pixel lines on the 780x580 canvas, which has an AliceBlue
            ' background.
            Dim gji As New System.Drawing.Pen(Color.Black, 0)
            Dim f1 As New System.Drawing.Font(Label31.Font, FontStyle.Regular)
            Dim bmap As Bitmap
            bmap = New Bitmap(780, 580)
            Dim g As Graphics
            g = Graphics.FromImage(bmap)
            g.InterpolationMode = Drawing2D.InterpolationMode.High
            g.Clear(Color.AliceBlue)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim intHeight, intWidth As Integer
            Dim bmap3 As Bitmap
            intHeight = PictureBox1.Image.Height
            intWidth = PictureBox1.Image.Width
            ' Setting XmlResolver to Nothing keeps Load from fetching external resources
            ' referenced by the config.
            doc.XmlResolver = Nothing
            doc.Load(strPathConfig)
            rootnode = doc.DocumentElement
            intNum = rootnode.ChildNodes.Count - 1
            ' Shrinks the picture by lowering the height 20 pixels at a time and recomputing the
            ' width from the aspect ratio until the width is at most 250. For an 800x600 image,
            ' the height steps 580, 560 and so on down to 180, giving a width of 240.
            Do Until intWidth <= 250
                intHeight = intHeight - 20
                intWidth = intHeight * (PictureBox1.Image.Width / PictureBox1.Image.Height)
            Loop
            ' The scaled copy is drawn in the right column at (400,130), beside the label and
            ' value rows.
            bmap3 = New Bitmap(PictureBox1.Image, intWidth, intHeight)
            ' The grid is drawn at fixed pixel positions: labels at x=65 or 380, values at x=250
            ' or 550, and horizontal rules every 30 pixels.
            g.DrawLine(gji, 50, 40, 750, 40)
            g.DrawLine(gji, 50, 40, 50, 430)
            ' The title is the second attribute of the config's first child followed by "报价单".
            g.DrawString(rootnode.ChildNodes(0).Attributes(1).Value & "报价单", Label20.Font, Brushes.Black, 250, 50, New StringFormat)
            g.DrawLine(gji, 50, 90, 750, 90)
            g.DrawString("报价时间：" & CStr(Now()), f1, Brushes.Black, 65, 100, New StringFormat)
            g.DrawLine(gji, 50, 120, 750, 120)
            g.DrawString(Label1.Text, Label1.Font, Brushes.Black, 65, 130, New StringFormat)
            g.DrawLine(gji, 200, 120, 200, 430)
            g.DrawString(TextBox1.Text, f1, Brushes.Black, 250, 130, New StringFormat)
            g.DrawLine(gji, 350, 120, 350, 390)
            g.DrawImage(bmap3, 400, 130)
            g.DrawLine(gji, 750, 40, 750, 430)
            g.DrawLine(gji, 50, 150, 350, 150)
            g.DrawString(Label2.Text, Label1.Font, Brushes.Black, 65, 160, New StringFormat)
            g.DrawString(TextBox2.Text, f1, Brushes.Black, 250, 160, New StringFormat)
            g.DrawLine(gji, 50, 180, 350, 180)
            g.DrawString(Label3.Text, Label1.Font, Brushes.Black, 65, 190, New StringFormat)
            g.DrawString(TextBox3.Text, f1, Brushes.Black, 250, 190, New StringFormat)
            g.DrawLine(gji, 50, 210, 350, 210)
            g.DrawString(Label4.Text, Label1.Font, Brushes.Black, 65, 220, New StringFormat)
            g.DrawString(TextBox4.Text, f1, Brushes.Black, 250, 220, New StringFormat)
            g.DrawLine(gji, 50, 240, 350, 240)
            g.DrawString(Label5.Text, Label1.Font, Brushes.Black, 65, 250, New StringFormat)
            g.DrawString(TextBox5.Text, f1, Brushes.Black, 250, 250, New StringFormat)
            g.DrawLine(gji, 50, 270, 350, 270)
            g.DrawString(Label6.Text, Label1.Font, Brushes.Black, 65, 280, New StringFormat)
            g.DrawString(TextBox6.Text, f1, Brushes.Black, 250, 280, New StringFormat)
            g.DrawLine(gji, 50, 300, 350, 300)
            g.DrawString(Label7.Text, Label1.Font, Brushes.Black, 65, 310, New StringFormat)
            g.DrawString(TextBox7.Text, f1, Brushes.Black, 250, 310, New StringFormat)
            g.DrawLine(gji, 50, 330, 750, 330)
            g.DrawString(Label8.Text, Label1.Font, Brushes.Black, 65, 340, New StringFormat)
            g.DrawString(TextBox8.Text, f1, Brushes.Black, 250, 340, New StringFormat)
            g.DrawLine(gji, 500, 330, 500, 390)
            g.DrawString(Label9.Text, Label1.Font, Brushes.Black, 380, 340, New StringFormat)
            g.DrawString(TextBox9.Text, f1, Brushes.Black, 550, 340, New StringFormat)
            g.DrawLine(gji, 50, 360, 750, 360)
            g.DrawString(Label10.Text, Label1.Font, Brushes.Black, 65, 370, New StringFormat)
            g.DrawString(TextBox10.Text, f1, Brushes.Black, 250, 370, New StringFormat)
            g.DrawString(Label11.Text, Label1.Font, Brushes.Black, 380, 370, New StringFormat)
            g.DrawString(TextBox11.Text, f1, Brushes.Black, 550, 370, New StringFormat)
            g.DrawLine(gji, 50, 390, 750, 390)
            g.DrawString(Label12.Text, Label1.Font, Brushes.Black, 65, 400, New StringFormat)
            g.DrawString(TextBox12.Text, f1, Brushes.Black, 250, 400, New StringFormat)
            g.DrawLine(gji, 50, 430, 750, 430)
            g.DrawLine(gji, 50, 520, 750, 520)
            ' The footer joins the first and second attributes of children 0–4 on one line and
            ' children 5–7 on the next; a config with fewer than eight children, or children with
            ' fewer than two attributes, throws here.
            g.DrawString(rootnode.ChildNodes(0).Attributes(0).Value & "：" & rootnode.ChildNodes(0).Attributes(1).Value & " " & rootnode.ChildNodes(1).Attributes(0).Value & "：" & rootnode.ChildNodes(1).Attributes(1).Value & " " & rootnode.ChildNodes(2).Attributes(0).Value & "：" & rootnode.ChildNodes(2).Attributes(1).Value & " " & rootnode.ChildNodes(3).Attributes(0).Value & "：" & rootnode.ChildNodes(3).Attributes(1).Value & " " & rootnode.ChildNodes(4).Attributes(0).Value & "：" & rootnode.ChildNodes(4).Attributes(1).Value, Label1.Font, Brushes.Black, 60, 470, New StringFormat)
            g.DrawString(rootnode.ChildNodes(5).Attributes(0).Value & "：" & rootnode.ChildNodes(5).Attributes(1).Value & " " & rootnode.ChildNodes(6).Attributes(0).Value & "：" & rootnode.ChildNodes(6).Attributes(1).Value & " " & rootnode.ChildNodes(7).Attributes(0).Value & "：" & rootnode.ChildNodes(7).Attributes(1).Value, Label1.Font, Brushes.Black, 60, 500, New StringFormat)
            ' The file name matches the one that is deleted when the node is unchecked.
            bmap.Save(Application.StartupPath & "/yj/" & sjjs & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
            ' Releases the GDI+ objects created for this drawing.
            g.Dispose() : gji.Dispose() : f1.Dispose() : bmap3.Dispose() : bmap.Dispose()
        End If
    End Sub

    Private Sub MenuItem45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem45.Click
        Form17.DefInstance.Show()
    End Sub

    Private Sub Form1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag

    End Sub
    ''' <summary>
    ''' Closing the main form ends the whole application.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        End
    End Sub

End Class
