Imports System.Data.OleDb
Imports System.Xml

Partial Public Class Form1
    Inherits Form

    Friend WithEvents MainMenu1 As MainMenu
    Friend WithEvents MenuItem26 As MenuItem
    Friend WithEvents MenuItem35 As MenuItem
    Friend WithEvents MenuItem37 As MenuItem
    Friend WithEvents MenuItem38 As MenuItem
    Friend WithEvents MenuItem40 As MenuItem
    Friend WithEvents OleDbSelectCommand1 As OleDbCommand
    Friend WithEvents OleDbInsertCommand1 As OleDbCommand

    Public Shared ReadOnly Property DefInstance As Form1
        Get
            Return My.Forms.Form1
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then PictureBox1.Image?.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        DataSet11 = New DataSet1
        OleDbConnection1 = New OleDbConnection
        OleDbSelectCommand1 = New OleDbCommand
        OleDbInsertCommand1 = New OleDbCommand
        OleDbUpdateCommand1 = New OleDbCommand
        OleDbDeleteCommand1 = New OleDbCommand
        OleDbDataAdapter1 = New OleDbDataAdapter
        OpenFileDialog1 = New OpenFileDialog
        SaveFileDialog1 = New SaveFileDialog
        MenuItem40 = New MenuItem("修改资料")
        MenuItem35 = New MenuItem("打印资料")
        MenuItem37 = New MenuItem("浏览资料")
        MenuItem26 = New MenuItem("联系方式设置")
        MenuItem38 = New MenuItem("还原数据")
        MenuItem43 = New MenuItem("系统", {MenuItem40, MenuItem35, MenuItem37, MenuItem26, MenuItem38})
        MenuItem42 = New MenuItem("帮助主题")
        MenuItem45 = New MenuItem("关于")
        MenuItem44 = New MenuItem("帮助", {MenuItem42, MenuItem45})
        MainMenu1 = New MainMenu({MenuItem43, MenuItem44})
        ToolBar1 = New ToolBar
        TreeView2 = New TreeView
        Label20 = New Label
        PictureBox1 = New PictureBox
        Label1 = New Label : Label2 = New Label : Label3 = New Label : Label4 = New Label : Label5 = New Label
        Label6 = New Label : Label7 = New Label : Label8 = New Label : Label9 = New Label : Label10 = New Label
        Label11 = New Label : Label12 = New Label : Label31 = New Label
        TextBox1 = New TextBox : TextBox2 = New TextBox : TextBox3 = New TextBox : TextBox4 = New TextBox
        TextBox5 = New TextBox : TextBox6 = New TextBox : TextBox7 = New TextBox : TextBox8 = New TextBox
        TextBox9 = New TextBox : TextBox10 = New TextBox : TextBox11 = New TextBox : TextBox12 = New TextBox
        TextBox33 = New TextBox
        '
        'OleDbConnection1, OleDbDataAdapter1: ? parameters bound by SourceColumn, keyed on ID. The
        'insert sends the row's own ID, so a row added can be modified and deleted in the same run.
        '
        OleDbConnection1.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "/tybj.MDB"
        Dim columns As New List(Of String)
        For Each column As DataColumn In DataSet11.Tables("tybj").Columns
            columns.Add(column.ColumnName)
            OleDbInsertCommand1.Parameters.Add(New OleDbParameter(column.ColumnName, OleDbType.VarWChar, 0, column.ColumnName))
            OleDbUpdateCommand1.Parameters.Add(New OleDbParameter(column.ColumnName, OleDbType.VarWChar, 0, column.ColumnName))
        Next
        OleDbSelectCommand1.CommandText = "SELECT * FROM tybj"
        OleDbInsertCommand1.CommandText = "INSERT INTO tybj (" & Join(columns.ToArray, ", ") & ") VALUES (?" & Replace(Space(columns.Count - 1), " ", ", ?") & ")"
        OleDbUpdateCommand1.CommandText = "UPDATE tybj SET " & Join(columns.ToArray, " = ?, ") & " = ? WHERE ID = ?"
        OleDbDeleteCommand1.CommandText = "DELETE FROM tybj WHERE ID = ?"
        OleDbUpdateCommand1.Parameters.Add(New OleDbParameter("Original_ID", OleDbType.Integer, 0, "ID")).SourceVersion = DataRowVersion.Original
        OleDbDeleteCommand1.Parameters.Add(New OleDbParameter("Original_ID", OleDbType.Integer, 0, "ID")).SourceVersion = DataRowVersion.Original
        For Each command As OleDbCommand In {OleDbSelectCommand1, OleDbInsertCommand1, OleDbUpdateCommand1, OleDbDeleteCommand1}
            command.Connection = OleDbConnection1
        Next
        OleDbDataAdapter1.SelectCommand = OleDbSelectCommand1
        OleDbDataAdapter1.InsertCommand = OleDbInsertCommand1
        OleDbDataAdapter1.UpdateCommand = OleDbUpdateCommand1
        OleDbDataAdapter1.DeleteCommand = OleDbDeleteCommand1
        '
        'ToolBar1
        '
        For Each text As String In Split("添加资料 修改资料 删除资料 更新资料 查询资料 打印资料 套打设置 备份数据 还原数据 退出")
            ToolBar1.Buttons.Add(text)
        Next
        '
        'TreeView2
        '
        TreeView2.CheckBoxes = True
        TreeView2.SetBounds(8, 40, 170, 450)
        '
        'Label20
        '
        Label20.Text = "通用商品报价系统"
        Label20.Font = New Font("SimSun", 18.0!, FontStyle.Bold)
        Label20.TextAlign = ContentAlignment.MiddleCenter
        Label20.SetBounds(190, 40, 590, 36)
        '
        'Label1..Label12, Label31 and TextBox1..TextBox12, TextBox33: one row for each field of tybj.
        'Each edit goes to the row at once: Mono's EndCurrentEdit does not read the text boxes.
        '
        Dim labels() As Label = {Label1, Label2, Label3, Label4, Label5, Label6, Label7, Label8, Label9, Label10, Label11, Label12, Label31}
        Dim textBoxes() As TextBox = {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10, TextBox11, TextBox12, TextBox33}
        For i As Integer = 0 To 12
            labels(i).Text = columns(i + 1)
            labels(i).SetBounds(190, 84 + i * 31, 70, 22)
            textBoxes(i).SetBounds(260, 82 + i * 31, 200, 22)
            textBoxes(i).DataBindings.Add("Text", DataSet11, "tybj." & columns(i + 1), False, DataSourceUpdateMode.OnPropertyChanged)
            Controls.AddRange({labels(i), textBoxes(i)})
        Next
        '
        'PictureBox1: clicking it picks the product's picture
        '
        PictureBox1.BorderStyle = BorderStyle.FixedSingle
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.SetBounds(480, 84, 300, 240)
        OpenFileDialog1.Filter = "图片 (*.jpg;*.bmp;*.gif;*.png)|*.jpg;*.bmp;*.gif;*.png|All Files (*.*)|*.*"
        '
        'Form1
        '
        Controls.AddRange({TreeView2, Label20, PictureBox1, ToolBar1})
        ClientSize = New Size(790, 500)
        Menu = MainMenu1
        Text = "通用商品报价系统"
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strPathConfig = Application.StartupPath & "/config.xml"
        doc = New XmlDocument
        FillData()
    End Sub

    ''' <summary>
    ''' Fills DataSet11 from tybj.MDB and TreeView2 with one root node per product, and shows the
    ''' current row.
    ''' </summary>
    Public Sub FillData()
        DataSet11.Clear()
        OleDbDataAdapter1.Fill(DataSet11, "tybj")
        TreeView2.Nodes.Clear()
        For Each row As DataRow In DataSet11.Tables("tybj").Rows
            TreeView2.Nodes.Add(row("商品名称").ToString)
        Next
        jth()
    End Sub

    ''' <summary>
    ''' Shows the current row's picture, or cptp/wu.jpg when it has none or the file is gone, and
    ''' disposes the image it replaces.
    ''' </summary>
    Public Sub jth()
        Dim shown = PictureBox1.Image
        If TextBox33.Text <> "" AndAlso System.IO.File.Exists(TextBox33.Text) Then
            PictureBox1.Image = Image.FromFile(TextBox33.Text)
        Else
            PictureBox1.Image = Image.FromFile(Application.StartupPath & "/cptp/wu.jpg")
        End If
        shown?.Dispose()
    End Sub

    ''' <summary>
    ''' For a node below a root: finds the row whose 商品名称 is the node's text, and shows it.
    ''' </summary>
    Public Sub zcx()
        Dim myCount As Integer
        BindingContext(DataSet11, "tybj").Position = 0
        For myCount = 0 To BindingContext(DataSet11, "tybj").Count
            If String.Compare(TreeView2.SelectedNode.Text, TextBox2.Text, True) = 0 Then
                jth()
                Exit For
            End If
            BindingContext(DataSet11, "tybj").Position += 1
        Next
    End Sub

    ''' <summary>
    ''' s with every t removed.
    ''' </summary>
    Public Function AllDelStr(ByVal s As String, ByVal t As String) As String
        Return Replace(s, t, "")
    End Function

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The image it replaces is disposed, so that it does not keep the row's picture file open
        ' when 更新资料 deletes it.
        Dim shown = PictureBox1.Image
        PictureBox1.Image = Image.FromFile(OpenFileDialog1.FileName)
        shown?.Dispose()
    End Sub
End Class
