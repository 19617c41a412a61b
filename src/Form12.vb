''' <summary>
''' 浏览资料
''' </summary>
Public Class Form12
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form12
        Get
            Return My.Forms.Form12
        End Get
    End Property
End Class
