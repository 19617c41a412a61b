Imports System.Reflection
Imports Mono.Data.Sqlite

''' <summary>
''' The tests' hand on the program: a fresh tybj.MDB, clicks on Form1, and the answers to the
''' dialogs that a click opens: a Timer types each answer given (a file name, or "" for none) into
''' the next dialog and clicks its accept button, or closes a dialog that has none.
''' </summary>
Module Ui
    Public ReadOnly Here As String = Application.StartupPath
    ''' <summary>The text of each dialog answered by the last click.</summary>
    Public ReadOnly Said As New List(Of String)

    ''' <summary>Fills tybj.MDB with a product for each name, and shows Form1 on it.</summary>
    Function Start(ParamArray names() As String) As Form1
        For Each sheet In Directory.GetFiles(Here & "/yj") : File.Delete(sheet) : Next
        Sql("DELETE FROM tybj")
        For Each name In names
            Sql("INSERT INTO tybj (商品编号, 商品名称) VALUES (?, ?)", "A" & name, name)
        Next
        If Form1.DefInstance.Visible Then Form1.DefInstance.FillData() Else Form1.DefInstance.Show()
        Return Form1.DefInstance
    End Function

    ''' <summary>Gives a product a picture 40 wide, and shows Form1 again.</summary>
    Function Picture(name As String) As String
        Dim saved = Here & "/cptp/" & name & ".jpg"
        Using small As New Drawing.Bitmap(40, 30)
            small.Save(saved)
        End Using
        Sql("UPDATE tybj SET 图片 = ? WHERE 商品名称 = ?", saved, name)
        Form1.DefInstance.FillData()
        Return saved
    End Function

    Function Sql(text As String, ParamArray values() As Object) As DataTable
        Using connection As New SqliteConnection("Data Source=" & Here & "/tybj.MDB"), command As New SqliteCommand(text, connection)
            connection.Open()
            For Each value In values
                command.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Dim table As New DataTable
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function

    ''' <summary>Clicks toolbar button i.</summary>
    Sub Click(i As Integer, ParamArray answers() As String)
        Dim bar As ToolBar = Form1.DefInstance.ToolBar1
        Dim onButtonClick = GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Answering(answers, Sub() onButtonClick.Invoke(bar, {New ToolBarButtonClickEventArgs(bar.Buttons(i))}))
    End Sub

    ''' <summary>Clicks a control.</summary>
    Sub Click(control As Control, ParamArray answers() As String)
        Dim onClick = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Answering(answers, Sub() onClick.Invoke(control, {EventArgs.Empty}))
    End Sub

    Sub Answering(answers() As String, act As Action)
        Said.Clear()
        Dim left As New Queue(Of String)(answers)
        Dim answered As Form = Nothing
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Nothing
                For Each open As Form In Application.OpenForms
                    If open.Modal AndAlso open.Visible Then dialog = open
                Next
                If dialog Is Nothing OrElse dialog Is answered Then answered = dialog : Return
                answered = dialog
                Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Said.Add(If(text Is Nothing, dialog.Text, CStr(text.GetValue(dialog))))
                If left.Count > 0 Then
                    Dim typed = left.Dequeue()
                    If typed <> "" Then dialog.ActiveControl.Text = typed
                    If dialog.AcceptButton Is Nothing Then dialog.Close() Else dialog.AcceptButton.PerformClick()
                End If
            End Sub
        timer.Start()
        Try
            act()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(left)
    End Sub
End Module
