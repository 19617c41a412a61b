' Part of a Windows Forms window class, declaring OLE DB command and connection fields, a typed
' dataset, a tree view, a text box and four menu items; Option Strict Off allows implicit
' narrowing conversions and late binding.
Option Strict Off
Option Explicit On


Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO.File
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these objects' events, and assigning a new object to
    ''' a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents OleDbUpdateCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbDeleteCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbConnection1 As System.Data.OleDb.OleDbConnection
    Friend WithEvents DataSet11 As 通用商品报价系统.DataSet1
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem43 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem45 As System.Windows.Forms.MenuItem

End Class
