Public Class Form1Tests
    ''' <summary>
    ''' Port 5000 is bound once per process, so this is the run's one Form1.
    ''' </summary>
    <Fact>
    Public Sub LoadedForm1AnswersDatagramsOnPort5000()
        Dim output As New StringWriter()
        Console.SetOut(output)
        Using form As New WindowsApplication1.Form1(), sender As New UdpClient()
            form.Show()
            ' Found (unassigned slots keep CID 255), not found, a 3-byte packet dropped, then found again.
            For Each packet As Byte() In {New Byte() {&HFF, 1, 0, 0}, New Byte() {1, 1, 0, 0}, New Byte() {1, 1, 0}, New Byte() {&HFF, 0, 0, 0}}
                sender.Send(packet, packet.Length, "127.0.0.1", 5000)
            Next
            Dim deadline As Date = Date.Now.AddSeconds(10)
            While output.ToString().Split(ControlChars.Lf).Length < 4 AndAlso Date.Now < deadline
                Threading.Thread.Sleep(50)
            End While
        End Using
        Assert.Equal("Client was found.|Client not found!|Client was found.|", output.ToString().Replace(Environment.NewLine, "|"))
    End Sub
End Class
