' Receives UDP datagrams on port 5000 and keeps a table of client slots. Initialize must run
' before StartServer, since it creates the socket read by WaitForPackets. The receive thread calls
' the parser delegate itself, so each packet waits until the previous one is parsed.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module MultimediaClients
    Public Class Clients
        ''' <summary>
        ''' Fresh slots hold &amp;HFF, so a packet whose first byte is &amp;HFF matches an
        ''' unassigned slot.
        ''' </summary>
        Public CID As Byte = &HFF
        Public UniqueID(4) As Byte
        Public ClientAssigned As Boolean = False

        Sub New()
            UniqueID = New Byte() {&HFF, &HFF, &HFF, &HFF}
        End Sub
    End Class

    Private UDPclient As UdpClient
    Private receivePoint As IPEndPoint
    Private parsingThreads(100) As Thread
    Private currentParsingThreadNumber As Integer

    Public Function CheckClient(ByRef ClientsList() As Clients, ByVal CID As Byte) As Boolean
        ' UBound is 0 for a one-element list, so that single slot is never scanned.
        If UBound(ClientsList) = 0 Then
            Return False
        End If

        For Each Client As Clients In ClientsList
            If Client.CID = CID Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub Initialize(ByRef ClientsList() As Clients)
        UDPclient = New UdpClient(5000)
        ' Receive overwrites this endpoint with each sender's address.
        receivePoint = New IPEndPoint(IPAddress.Any, 0)

        For i As Integer = 0 To ClientsList.Length - 1
            ClientsList(i) = New Clients
        Next

    End Sub

    Public Delegate Sub DataParser(ByVal data() As Byte)
    Public CallBack As DataParser

    Public Sub StartServer(ByVal SetCallback As DataParser)
        CallBack = SetCallback
        Dim UDPThread As Thread
        UDPThread = New Thread(AddressOf WaitForPackets)
        UDPThread.IsBackground = True
        UDPThread.Start()
    End Sub

    Public Sub WaitForPackets()
        While True
            Dim receive() As Byte = UDPclient.Receive(receivePoint)

            If currentParsingThreadNumber = parsingThreads.Length Then
                currentParsingThreadNumber = 0
            End If

            'parse
            CallBack(receive)
            currentParsingThreadNumber += 1
        End While
    End Sub
End Module
