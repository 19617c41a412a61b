''' <summary>
''' 查询资料
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form2
        Get
            Return My.Forms.Form2
        End Get
    End Property
End Class
