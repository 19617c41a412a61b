''' <summary>
''' 打印资料: prints the sheets in yj/ one a page, moved by 套打设置's offsets.
''' </summary>
Public Class Form7
    Inherits System.Windows.Forms.Form

    Friend ListBox1 As New ListBox With {.Location = New Point(10, 10), .Size = New Size(300, 200)}
    Friend WithEvents Button1 As New Button With {.Text = "预览", .Location = New Point(150, 220)}
    Friend WithEvents Button2 As New Button With {.Text = "打印", .Location = New Point(235, 220)}
    Friend WithEvents PrintDocument1 As New Printing.PrintDocument
    Friend PrintPreviewDialog1 As New PrintPreviewDialog With {.Document = PrintDocument1}
    ''' <summary>
    ''' Index into ListBox1 of the next sheet to draw; BeginPrint resets it, so each print or
    ''' preview run starts again from the first sheet.
    ''' </summary>
    Friend page As Integer

    Public Shared ReadOnly Property DefInstance As Form7
        Get
            Return My.Forms.Form7
        End Get
    End Property

    Public Sub New()
        Controls.AddRange({ListBox1, Button1, Button2})
        ClientSize = New Size(320, 255)
        Text = "打印资料"
    End Sub

    ''' <summary>
    ''' Handles both Load and Activated, so the list is rebuilt from yj each time the form regains
    ''' focus and picks up sheets Form1 has rendered or deleted meanwhile.
    ''' </summary>
    Private Sub Form7_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, MyBase.Activated
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(IO.Directory.GetFiles(Application.StartupPath & "/yj", "*.jpg"))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Mono's preview leaves its own controller on the document; 打印 needs the printer's back.
        Dim printer = PrintDocument1.PrintController
        If ListBox1.Items.Count > 0 Then PrintPreviewDialog1.ShowDialog()
        PrintDocument1.PrintController = printer
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' With an empty list nothing is printed, since PrintPage would index item 0.
        If ListBox1.Items.Count > 0 Then PrintDocument1.Print()
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        page = 0
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Items are full paths from GetFiles; Using disposes each sheet after drawing, so the file
        ' is not left open while Form1 may delete it.
        Using sheet = Image.FromFile(ListBox1.Items(page))
            ' The offsets are read again for each page; with 左边距 20 and 上边距 0, the sheet's
            ' top-left corner lands at (20, 0) in the page's Graphics units.
            e.Graphics.DrawImage(sheet, CSng(GetSetting("通用商品报价系统", "套打", "左边距", "0")), CSng(GetSetting("通用商品报价系统", "套打", "上边距", "0")))
        End Using
        page += 1
        ' With three sheets, pages 0, 1 and 2 are drawn, and HasMorePages turns false after the
        ' third.
        e.HasMorePages = page < ListBox1.Items.Count
    End Sub
End Class
