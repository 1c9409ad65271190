' Declares the empty module TCPClientes with socket and SQL client imports.
Imports System.Net.Sockets
Imports System.Data.SqlClient

Module TCPClientes

End Module
