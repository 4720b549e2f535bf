''' <summary>
''' The peer demo of the tests: "VbDemoTests.exe eq|host" starts the VB demo's formMain in the
''' current folder in that role, presses Start, and then does each command read from stdin,
''' answering "ok" or "err text": click form ctrl | pick form ctrl index | type form ctrl text |
''' answer text | disabled form ctrl | quit.
''' </summary>
Public Module Peer
    Public Function Main(ByVal args() As String) As Integer
        Dim ui As New Ui(Environment.CurrentDirectory)
        ui.Start(If(args(0) = "host", 0, 1))
        Console.WriteLine("ok")
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing AndAlso line <> "quit"
            Dim c() As String = line.Split(New Char() {" "c}, 4)
            Try
                Select Case c(0)
                    Case "click" : ui.Click(c(1), c(2))
                    Case "pick" : ui.Pick(c(1), c(2), CInt(c(3)))
                    Case "type" : ui.Type(c(1), c(2), If(c.Length > 3, c(3), ""))
                    Case "answer" : ui.Answer(c(1))
                    Case "disabled" : If ui.Enabled(c(1), c(2)) Then Throw New InvalidOperationException(c(2) & " is enabled")
                End Select
                Console.WriteLine("ok")
            Catch ex As Exception
                Console.WriteLine("err " & ex.Message)
            End Try
            line = Console.ReadLine()
        End While
        ui.Close()
        Return 0
    End Function
End Module
