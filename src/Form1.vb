''' <summary>
''' On form load, fills the 21-slot client table, then starts a UDP listener that passes each packet
''' to ParseData on its background thread; packets under 4 bytes are dropped, others matched by
''' first byte.
''' </summary>
Public Class Form1
    Dim clientArray(20) As Clients
    Public Sub Main() Handles MyBase.Load
        Initialize(clientArray)
        StartServer(AddressOf ParseData)
    End Sub

    Public Sub ParseData(ByVal data() As Byte)
        If data.Length < 4 Then
            GC.SuppressFinalize(data)
            Exit Sub
        End If

        Dim CID As Byte = data(0)
        Dim SID As Byte = data(1)
        Dim DataType As Byte = data(2)
        If CheckClient(clientArray, CID) = True Then
            Console.WriteLine("Client was found.")
        Else
            Console.WriteLine("Client not found!")
            If SID = 1 Then

            End If
        End If

        GC.SuppressFinalize(data)
    End Sub
End Class
