''' <summary>
''' 打印资料
''' </summary>
Public Class Form7
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form7
        Get
            Return My.Forms.Form7
        End Get
    End Property
End Class
