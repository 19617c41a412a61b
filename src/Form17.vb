''' <summary>
''' 关于
''' </summary>
Public Class Form17
    Inherits System.Windows.Forms.Form

    Public Shared ReadOnly Property DefInstance As Form17
        Get
            Return My.Forms.Form17
        End Get
    End Property
End Class
