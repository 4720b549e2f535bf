' Gathers the local host name and its IPv4 addresses through DNS when constructed. ip_list is
' sized for every address returned, but only the first ip_count slots hold text; addresses of
' other families are skipped, leaving the later slots Nothing.
Imports System.Net

Class class_Network
    Public host_name As String
    Public ip_count As Integer = 0
    Public ip_list() As String

    Sub New()
        host_name = ""
        ip_count = 0
        Dim ipAdrs() As IPAddress
        Dim ipEnt As IPHostEntry
        Dim n As Integer = 0

        host_name = Dns.GetHostName()
        ipEnt = Dns.GetHostEntry(host_name)
        ipAdrs = Dns.GetHostAddresses(host_name)
        n = ipAdrs.Length
        If n <= 0 Then Exit Sub
        ReDim ip_list(n - 1)
        For i As Integer = 0 To n - 1
            If ipAdrs(i).AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                ip_list(ip_count) = ipAdrs(i).ToString()
                ip_count += 1
            End If
        Next
    End Sub

End Class
