' Stand-in for the layout controller (the command station on the serial line), which is a device
' and not rebuilt here. It opens the other end of a pty pair made by socat, prints each command
' that the program's DataLink sends, and answers sensor module queries from the occupied sensor
' addresses given on the command line. Typing an address on standard input toggles that sensor.
'   usage: mono Controller.exe [device file, default "controller"] [occupied address ...]
Imports System.Collections.Generic
Imports System.IO
Imports System.Threading

Module Controller
    Private ReadOnly mOccupied As New HashSet(Of Integer)

    Sub Main(ByVal args As String())
        Dim device As String = "controller"
        For Each arg As String In args
            Dim address As Integer
            If Integer.TryParse(arg, address) Then mOccupied.Add(address) Else device = arg
        Next
        ' A stream each way: one stream's buffer would send read bytes back with the reply.
        Dim port As New FileStream(device, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim reply As New FileStream(device, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Console.WriteLine("Controller on " & device & ", occupied sensors: " & String.Join(" ", mOccupied))
        Dim input As New Thread(AddressOf ReadConsole)
        input.IsBackground = True
        input.Start()

        Dim first As Integer = -1
        Do
            Dim b As Integer = port.ReadByte()
            If b < 0 Then Exit Do
            If first < 0 AndAlso (b <= 31 OrElse (b >= &H40 AndAlso b <= &H4F) OrElse b = &H21 OrElse b = &H22) Then
                ' The first byte of a two-byte command; the address follows.
                first = b
                Continue Do
            End If
            If first >= 0 Then
                PrintCommand(first, b)
                first = -1
            ElseIf b = &H60 Then
                Console.WriteLine("Power on (60)")
            ElseIf b = &HC0 Then
                Console.WriteLine("Power on (C0)")
            ElseIf b = &H61 Then
                Console.WriteLine("Power off")
            ElseIf b = &H20 Then
                Console.WriteLine("Solenoid release")
            ElseIf b >= &HC1 AndAlso b <= &HDF Then
                Dim data As Integer = ModuleData(b - &HC0)
                Console.WriteLine("Sensor module {0} query, reply {1:X4}", b - &HC0, data)
                reply.Write(New Byte() {CByte(data >> 8), CByte(data And &HFF)}, 0, 2)
                reply.Flush()
            Else
                Console.WriteLine("Unknown byte {0:X2}", b)
            End If
        Loop
    End Sub

    Private Sub PrintCommand(ByVal command As Integer, ByVal address As Integer)
        If command <= 31 Then
            Dim lights As String = If((command And 16) <> 0, "on", "off")
            If (command And 15) = 15 Then
                Console.WriteLine("Locomotive {0} direction change, lights {1}", address, lights)
            Else
                Console.WriteLine("Locomotive {0} speed {1}, lights {2}", address, command And 15, lights)
            End If
        ElseIf command >= &H40 Then
            Console.WriteLine("Locomotive {0} functions F1 {1} F2 {2} F3 {3} F4 {4}", address,
                              command And 1, (command >> 1) And 1, (command >> 2) And 1, (command >> 3) And 1)
        Else
            Dim position As String = If(command = &H21, "straight / on", "curved / off")
            Console.WriteLine("Turnout or accessory {0} {1}", address, position)
        End If
    End Sub

    ''' <summary>
    ''' Sensor address a is module (a - 1) \ 16 + 1, bit &H10000 >> ((a - 1) Mod 16 + 1).
    ''' </summary>
    Private Function ModuleData(ByVal sensorModule As Integer) As Integer
        Dim data As Integer = 0
        SyncLock mOccupied
            For Each address As Integer In mOccupied
                If (address - 1) \ 16 + 1 = sensorModule Then data = data Or (&H10000 >> ((address - 1) Mod 16 + 1))
            Next
        End SyncLock
        Return data
    End Function

    Private Sub ReadConsole()
        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then Exit Do
            Dim address As Integer
            If Not Integer.TryParse(line.Trim(), address) Then Continue Do
            SyncLock mOccupied
                If Not mOccupied.Remove(address) Then mOccupied.Add(address)
                Console.WriteLine("Occupied sensors: " & String.Join(" ", mOccupied))
            End SyncLock
        Loop
    End Sub
End Module
