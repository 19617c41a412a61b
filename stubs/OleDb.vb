' Stand-in for System.Data.OleDb: Mono leaves it unimplemented and there is no Jet engine. It holds
' only the classes and members this program calls and hands the work on to SQLite through
' Mono.Data.Sqlite; of the connection string it reads Data Source alone.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
        VarWChar = 202
    End Enum

    Public Class OleDbConnection
        Friend ReadOnly Inner As New SqliteConnection

        ''' <summary>
        ''' This property is write-only in the stub, unlike System.Data.OleDb, where
        ''' ConnectionString can also be read back.
        ''' </summary>
        Public WriteOnly Property ConnectionString As String
            Set(ByVal value As String)
                Dim builder As New DbConnectionStringBuilder With {.ConnectionString = value}
                Inner.ConnectionString = "Data Source=" & CStr(builder("Data Source"))
            End Set
        End Property
    End Class

    Public Class OleDbParameter
        Friend ReadOnly Inner As SqliteParameter

        ' SQLite binds the ? marks by position, so the parameter keeps no name.
        Public Sub New(ByVal name As String, ByVal type As OleDbType, ByVal size As Integer, ByVal sourceColumn As String)
            Inner = New SqliteParameter(If(type = OleDbType.Integer, DbType.Int32, DbType.String), size, sourceColumn)
        End Sub

        Public WriteOnly Property SourceVersion As DataRowVersion
            Set(ByVal value As DataRowVersion)
                Inner.SourceVersion = value
            End Set
        End Property
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly Inner As SqliteParameterCollection

        Friend Sub New(ByVal inner As SqliteParameterCollection)
            Me.Inner = inner
        End Sub

        Public Function Add(ByVal value As OleDbParameter) As OleDbParameter
            Inner.Add(value.Inner)
            Return value
        End Function
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Inner As New SqliteCommand
        Public ReadOnly Parameters As New OleDbParameterCollection(Inner.Parameters)

        Public WriteOnly Property CommandText As String
            Set(ByVal value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public WriteOnly Property Connection As OleDbConnection
            Set(ByVal value As OleDbConnection)
                Inner.Connection = value.Inner
            End Set
        End Property
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        ''' <summary>
        ''' The command properties can only be set in this stub; the library's OleDbDataAdapter also
        ''' returns them when read.
        ''' </summary>
        Public Shadows WriteOnly Property SelectCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value.Inner
            End Set
        End Property

        Public Shadows WriteOnly Property InsertCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                MyBase.InsertCommand = value.Inner
            End Set
        End Property

        Public Shadows WriteOnly Property UpdateCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                MyBase.UpdateCommand = value.Inner
            End Set
        End Property

        Public Shadows WriteOnly Property DeleteCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                MyBase.DeleteCommand = value.Inner
            End Set
        End Property
    End Class

End Namespace
