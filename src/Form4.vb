''' <summary>
''' 套打设置
''' </summary>
Public Class Form4
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form4
        Get
            Return My.Forms.Form4
        End Get
    End Property
End Class
