''' <summary>
''' 还原数据
''' </summary>
Public Class Form14
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form14
        Get
            Return My.Forms.Form14
        End Get
    End Property
End Class
