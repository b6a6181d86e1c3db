' Declares the Exportall class, which has no members.
Imports ChilkatDotNet2
Imports System.Net.Sockets
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports System.Data.OleDb
Imports DevComponents.AdvTree

Public Class Exportall

End Class
