''' <summary>
''' The data set of tybj.MDB: the table tybj, keyed on the auto-increment ID.
''' </summary>
Public Class DataSet1
    Inherits DataSet

    Public Sub New()
        Dim tybj As DataTable = Tables.Add("tybj")
        tybj.PrimaryKey = {tybj.Columns.Add("ID", GetType(Integer))}
        tybj.Columns("ID").AutoIncrement = True
        For Each name As String In Split("商品编号 商品名称 规格型号 品牌 产地 单位 包装 单价 数量 交货期 付款方式 备注 图片")
            tybj.Columns.Add(name)
        Next
    End Sub
End Class
