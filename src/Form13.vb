''' <summary>
''' 联系方式设置
''' </summary>
Public Class Form13
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form13
        Get
            Return My.Forms.Form13
        End Get
    End Property
End Class
