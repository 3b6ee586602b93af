' Links a serial port to the rest of the program through shared events and queues. Any thread can
' queue outgoing locations, plain messages and "HD" data, and a single background worker writes
' them. Incoming bytes are split at carriage returns into frames, which are parsed and raised as
' events. Start must run first: it records the machine ID, opens the port and starts the worker,
' and Stop clears _isRunning so the worker loop ends. Binary location frames are byte-stuffed by
' EncodeBinary and DecodeBinary so that CR can only mark a frame's end, and they carry a CRC-16
' for integrity.
Imports wclSerial
Imports wclCommunication

Namespace NORMENIA
Public Class SerialTransfer
    ''' <summary>
    ''' Raised from pipe-separated text frames, where location is "lat,lon" or "lat,lon,azimuth".
    ''' </summary>
    Public Shared Event OnLocationReceived(ByVal location As String, ByVal Color As String, ByVal machineID As String)
    ''' <summary>
    ''' Raised from checksummed binary frames, where timestamp is in seconds as built in
    ''' NewMessageReceived.
    ''' </summary>
    Public Shared Event OnLocationWGS84Received(ByVal latitude As Double, ByVal longitude As Double, _
                                                ByVal Color As String, ByVal machineID As String, ByVal timestamp As Double)
    Public Shared Event OnLocationSent(ByVal count As Integer)
    Public Shared Event OnMessageReceived(ByVal location As String, ByVal machineID As String)
    Public Shared Event OnError(ByVal message As String)
    Public Shared Event OnHDataReceived(ByVal hData As String)
    ''' <summary>
    ''' Progress reporting must stay enabled because SendLocation calls ReportProgress after each
    ''' write.
    ''' </summary>
    Private Shared WithEvents _writeBackgroudWorker As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
    Private Shared WithEvents _serialClient As wclSerialClient
    Private Shared machine As String

    Private Shared _isRunning As Boolean

    ''' <summary>
    ''' Reference point for the five-second hold-off in SendLocation and SendHData; at
    ''' DateTime.MinValue the hold-off ends at once.
    ''' </summary>
    Private Shared _lastCommand As DateTime = DateTime.MinValue
    Private Shared _toSendLocation As New Queue(Of String)
    Private Shared _toSendMessage As New Queue(Of String)
    Private Shared _toSendHData As New Queue(Of String)

    ''' <summary>
    ''' First byte of CR, which marks the end of a frame in the incoming stream.
    ''' </summary>
    Private Shared ReadOnly _messageSeparator = Text.Encoding.UTF8.GetBytes(wclSerial.wclCommConst.CR)(0)
    ''' <summary>
    ''' Holds received bytes that do not yet end in a separator, carried over between OnData calls.
    ''' </summary>
    Private Shared _input As New List(Of Byte)

    ''' <summary>
    ''' Separator byte that EncodeBinary removes from payloads and DecodeBinary puts back.
    ''' </summary>
    Private Shared ReadOnly _BSSSeparator = Text.Encoding.ASCII.GetBytes(wclSerial.wclCommConst.CR)(0)
    ''' <summary>
    ''' Used only to number the console log lines in SendLocation.
    ''' </summary>
    Private Shared _binaryMessageCounter As Integer = 0

    ''' <summary>
    ''' Read once when the type is initialised, keeping only the string entries; colour indices on
    ''' the wire map into this list.
    ''' </summary>
    Private Shared ReadOnly colorList As List(Of String) = Frm_NORMENIA.GetColor().OfType(Of String).ToList()

    Public Shared ReadOnly Property IsRunning() As Boolean
        Get
            Return _isRunning
        End Get
    End Property

    Public Shared Sub AddLocationToSend(ByVal location As String)
        SyncLock _toSendLocation
            _toSendLocation.Enqueue(location)
        End SyncLock
    End Sub

    Public Shared Sub AddMessageToSend(ByVal message As String)
        SyncLock _toSendMessage
            _toSendMessage.Enqueue(message)
        End SyncLock
    End Sub

    Public Shared Sub AddHDataToSend(ByVal message As String)
        SyncLock _toSendHData
            _toSendHData.Enqueue(message)
        End SyncLock
    End Sub

    Public Shared Sub Start(ByVal serialPortName As String, ByVal machineID As String, _
                            ByVal handshake As IO.Ports.Handshake)
        ' The ID is stored before the port opens so that SendMessage can prefix it later.
        machine = machineID
        _isRunning = True
        ' A client that is still connected is disconnected first, and the worker is asked to
        ' cancel before a new client replaces it.
        If _serialClient IsNot Nothing AndAlso _serialClient.State <> wclConnectionState.csDisconnected Then
            Dim discoonect = _serialClient.Disconnect()
            _writeBackgroudWorker.WorkerSupportsCancellation = True
            _writeBackgroudWorker.CancelAsync()
            _writeBackgroudWorker.Dispose()
        End If
        _serialClient = New wclSerialClient()
        _serialClient.DeviceName = serialPortName
        Dim connect = _serialClient.Connect()
        ' A nonzero result from Connect is a failure code, reported in hex; the worker is not
        ' started in that case.
        If connect <> 0 Then
            _isRunning = False
            RaiseEvent OnError("Serial port " + serialPortName + " could not be opened: 0x" + connect.ToString("X8"))
            Exit Sub
        End If
        Dim readBufferSize = _serialClient.SetReadBufferSize(4096)
        ' Starting a worker that is already busy would throw, so a running loop is left alone.
        If Not _writeBackgroudWorker.IsBusy Then
            _writeBackgroudWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>Configure serial port</summary>
    Private Shared Sub _serialClient_OnConnect() Handles _serialClient.OnConnect

        ' The current settings are read first so that only the fields set below change.
        Dim Config As wclSerialConfig 'serial port config structure
        ' Get current serial port configuration 
        _serialClient.GetConfig(Config)

        Config.BaudRate = 9600
        Config.Parity = wclSerialParity.spNone '// No parity bit 
        Config.ByteSize = 8              '// 8 data bits 

        Config.DtrControl = wclSerialDtrControl.ctEnable '// Enable Data Terminal Ready (DTR) flow control
        Config.RtsControl = wclSerialRtsControl.ctEnable '// Enable Ready To Send (RTS) flow control 

        '// Apply changes to serial port 
        Dim SetRes As Integer = _serialClient.SetConfig(Config)
    End Sub

    Public Shared Sub [Stop]()
        ' Ends the worker loop after its current pass and cuts short any hold-off wait in
        ' progress.
        _isRunning = False
        If _serialClient IsNot Nothing Then
            Dim disconnect = _serialClient.Disconnect()
        End If
    End Sub

    Private Shared Sub _serialClient_OnData(ByVal Sender As Object, ByVal Data() As Byte) Handles _serialClient.OnData
        ' Locks the buffer because data events may overlap; every completed frame is handled
        ' inside the lock.
        SyncLock _input
            _input.AddRange(Data)
            If _input.Contains(_messageSeparator) Then
                Dim currMessage As List(Of Byte)
                currMessage = New List(Of Byte)
                ' Each separator completes one frame. Bytes after the last separator are kept as
                ' the start of the next frame, so "AB\rC" raises "AB" and keeps "C".
                For Each b In _input
                    If b = _messageSeparator Then
                        Try
                            ' An exception from one frame is swallowed so that later frames in the
                            ' same buffer are still parsed.
                            NewMessageReceived(currMessage.ToArray())
                        Catch ex As Exception
                        End Try
                        currMessage.Clear()
                    Else
                        currMessage.Add(b)
                    End If
                Next
                _input.Clear()
                _input.AddRange(currMessage)

            End If
            ' Once more than 1000 bytes pile up without a separator, the partial frame is dropped.
            If _input.Count > 1000 Then
                _input.Clear()
            End If
        End SyncLock
    End Sub

    Private Shared Sub _writeBackgroudWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles _writeBackgroudWorker.DoWork
        ' Each pass drains the location queue first, then HData, then messages. Only this loop
        ' dequeues, so a Count read outside the lock still finds the item.
        While _isRunning
            Try

                ' A location is only peeked before sending and dequeued afterwards, so if
                ' the write throws it stays at the head and is tried again on the next pass; a
                ' location that cannot be parsed is dropped.
                While _toSendLocation.Count > 0
                    Dim location As String
                    SyncLock _toSendLocation
                        location = _toSendLocation.Peek()
                    End SyncLock
                    Try
                        SendLocation(location)
                    Catch exParse As Exception When TypeOf exParse Is FormatException OrElse TypeOf exParse Is OverflowException
                        Console.WriteLine(exParse.Message)
                    End Try
                    SyncLock _toSendLocation
                        _toSendLocation.Dequeue()
                    End SyncLock
                    Threading.Thread.Sleep(50)
                End While

                ' Unlike a location, an HData item is dequeued before it is sent, so a write that
                ' throws is not retried.
                While _toSendHData.Count > 0
                    Dim readData = ""
                    SyncLock _toSendHData
                        readData = _toSendHData.Dequeue()
                    End SyncLock
                    SendHData(readData)
                    Threading.Thread.Sleep(150)
                End While


                While _toSendMessage.Count > 0
                    Dim readData = ""
                    SyncLock _toSendMessage
                        readData = _toSendMessage.Dequeue()
                    End SyncLock
                    SendMessage(readData)
                End While

            Catch ex2 As TimeoutException
                Threading.Thread.Sleep(50)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Threading.Thread.Sleep(500)
            End Try
            Threading.Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Runs through the worker's progress mechanism, so OnLocationSent fires once for each written
    ''' location.
    ''' </summary>
    Private Shared Sub _writeBackgroudWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _writeBackgroudWorker.ProgressChanged
        RaiseEvent OnLocationSent(1)
    End Sub

    Private Shared Sub NewMessageReceived(ByVal b As Byte())
        Dim message = System.Text.Encoding.UTF8.GetString(b)

        ' Frames starting with "HD" come from the server and pass on everything after the prefix
        ' unparsed.
        If message.StartsWith("HD") Then
            'Message is from server
            RaiseEvent OnHDataReceived(message.Substring(2))

        ElseIf message.Length >= 5 Then ' minimum valid length
            If message = "HELLO1" Then Exit Sub 'legacy implementation
            Dim data As String()
            ' A "#" means a binary frame. Its decoded layout is machine ID, "#", a colour byte,
            ' latitude, longitude, seconds and block count (four big-endian bytes each), then a
            ' big-endian CRC.
            If message.Contains("#") Then
                Dim binaryMessage As Byte() = DecodeBinary(b)
                Dim headerSeparator As Byte = Text.Encoding.ASCII.GetBytes("#")(0)
                Dim headerSeparatorIdx As Integer = Array.IndexOf(binaryMessage, headerSeparator)
                ' An ID is required, so a "#" at index 0 or no "#" at all drops the frame.
                If headerSeparatorIdx <= 0 Then Exit Sub
                Dim machineID As String = Text.Encoding.UTF8.GetString(binaryMessage.Take(headerSeparatorIdx).ToArray())
                Dim rest = binaryMessage.Skip(headerSeparatorIdx + 1)
                ' Rest must hold exactly 19 bytes: 1 + 4 + 4 + 4 + 4 + 2.
                If rest.Count() <> 19 Then Exit Sub 'incomplete message
                Dim colorIndex As Byte = rest.First()
                ' Colour 0 maps to 13, and the value is then doubled and capped at the last list
                ' index. For example, 3 selects entry 6 and 0 selects entry 26. A Byte of 128 or
                ' more overflows when doubled, and the caller discards that frame.
                If colorIndex = 0 Then colorIndex = 13
                colorIndex *= 2
                colorIndex = System.Math.Min(colorList.Count - 1, colorIndex)
                Dim color As String = colorList(colorIndex)
                ' Bytes are reversed from wire order into the order that BitConverter reads on a
                ' little-endian host.
                Dim lati As Single = BitConverter.ToSingle(rest.Skip(1).Take(4).Reverse().ToArray(), 0)
                Dim longi As Single = BitConverter.ToSingle(rest.Skip(5).Take(4).Reverse().ToArray(), 0)
                Dim historicalSeconds As UInt32 = BitConverter.ToUInt32(rest.Skip(9).Take(4).Reverse().ToArray(), 0)
                Dim blockCount As UInt32 = BitConverter.ToUInt32(rest.Skip(13).Take(4).Reverse().ToArray(), 0)

                Dim givenCheckSum As UInt16 = BitConverter.ToUInt16(rest.Skip(17).Take(2).Reverse().ToArray(), 0)
                ' The CRC covers every decoded byte except the last two, which include the ID and
                ' "#".
                Dim expectedCheckSum As UInt16 = GetCRC16Checksum(binaryMessage.Take(binaryMessage.Length - 2).ToArray())
                If givenCheckSum <> expectedCheckSum Then
                    Exit Sub 'invalid message (corrupted)
                End If
                ' For example, 100 seconds and 3 blocks give 100 + 12 * 3 = 136.
                RaiseEvent OnLocationWGS84Received(lati, longi, color, machineID, historicalSeconds + 12 * blockCount)
            Else
                ' Text frames have the form ID|colour|lat|lon with an optional azimuth.
                ' "M1|Red|47.1|8.5|90" raises "47.1,8.5,90", and fields after the fifth are
                ' ignored.
                data = message.Split("|"c)
                If data.Length >= 4 Then ' at least 4 elements

                    Dim machineID As String = data(0)

                    Dim color As String = data(1)

                    Dim loc As String = data(2) + ","c + data(3)

                    If data.Length = 5 Then ' has azimuth
                        loc += ","c + data(4)
                    End If

                    RaiseEvent OnLocationReceived(loc, color, machineID)
                End If

                data = message.Split("#"c)
                If data.Length >= 4 Then ' at least 4 elements

                    Dim machineID As String = data(0)

                    Dim color As String = data(1)

                    Dim loc As String = data(2) + "#" + data(3)

                    RaiseEvent OnLocationReceived(loc, color, machineID)
                End If
            End If
        End If

    End Sub

    Private Shared Function EncodeBinary(ByVal b() As Byte) As Byte()
        ' A placeholder byte goes in front and a CR at the end. Each block's first byte then
        ' becomes the distance to the next CR, and the CR it reaches becomes the next block's
        ' length byte. [65,13,66] becomes [2,65,2,66,13], so the only CR left is the trailing one.
        Dim message = New List(Of Byte)(b)
        message.Insert(0, 0) 'so that every message can be decoded simply by firstLength=nextByte-1
        message.Add(_BSSSeparator)
        Dim i = 0 'index
        Dim l = 1 'length of block
        While (i + l < message.Count)
            While message(i + l) <> _BSSSeparator
                ' Blocks are capped at 255 bytes. A "*" inserted at offset 255 becomes the next
                ' length byte without using up a real CR.
                If l = 255 Then
                    message.Insert(i + 255, Asc("*"))
                    Exit While
                Else
                    l += 1
                End If
            End While
            If message(i + l) = _BSSSeparator AndAlso l = 255 Then
                message.Insert(i + 255, Asc("*"))
            End If
            message(i) = l
            i = i + l
            l = 1
        End While
        Return message.ToArray()
    End Function

    Private Shared Function DecodeBinary(ByVal b() As Byte) As Byte()
        Dim message = b.ToList()
        ' The first byte gives the offset of the first restored separator and is then removed, so
        ' that offset drops by one.
        Dim i = message(0) - 1 'index
        Dim l As Integer = message(0) 'length of block
        message.RemoveAt(0)
        Dim asterisk As Boolean = False
        While i < message.Count - 1
            ' A normal length byte is turned back into CR and gives the step to the next one.
            ' After a 255-long block, the inserted byte is removed instead. [2,65,2,66] decodes to
            ' [65,13,66].
            If l <> 255 AndAlso Not asterisk Then
                asterisk = False
                l = message(i)
                message(i) = _BSSSeparator
            Else
                asterisk = message(i) = 255
                l = message(i) - 1
                message.RemoveAt(i)
            End If
            i += l
        End While
        ' Drops the trailing CR when the input still has it; frames from OnData arrive without it.
        If message.Last() = _BSSSeparator Then
            message.RemoveAt(message.Count - 1)
        End If
        Return message.ToArray()
    End Function

    Private Shared Sub SendLocation(ByVal location As String)

        ' Waits until five seconds have passed since _lastCommand, or until Stop is called.
        While _isRunning AndAlso (Now - _lastCommand) < New TimeSpan(0, 0, 5)
            Threading.Thread.Sleep(200)
        End While
        Dim byteData() As Byte
        If location.Contains("#") Then
            ' Input is "ID#colour#lat#lon#timestamp". Fewer than five fields sends nothing and
            ' reports no progress.
            Dim data = location.Trim().Split("#"c)

            If data.Count < 5 Then Exit Sub

            Dim machineID = data(0)

            Dim color = data(1)

            ' The list position is halved and rounded by CInt: position 6 gives 3, position 5
            ' gives 2, and a colour that is not found gives 0.
            Dim colorIndex As Integer = CInt(colorList.IndexOf(color) / 2)

            Dim lati = Single.Parse(data(2), System.Globalization.CultureInfo.InvariantCulture)

            Dim longi = Single.Parse(data(3), System.Globalization.CultureInfo.InvariantCulture)

            Dim timestamp = data(4)

            ' The timestamp becomes seconds since 1970-01-01 and is sent as a big-endian Int32.
            ' Values outside Int32 throw OverflowException, which the worker logs before dropping
            ' the location.
            Dim timespan = Date.Parse(timestamp, System.Globalization.CultureInfo.InvariantCulture).Subtract(New Date(1970, 1, 1)).TotalSeconds

            Dim message As List(Of Byte) = Text.Encoding.UTF8.GetBytes(machineID + "#").ToList()

            message.Add(colorIndex)
            ' Longitude goes before latitude, each as a big-endian Single, and the CRC over all
            ' preceding bytes is appended big-endian.
            message.AddRange(BitConverter.GetBytes(longi).Reverse())
            message.AddRange(BitConverter.GetBytes(lati).Reverse())
            message.AddRange(BitConverter.GetBytes(CInt(timespan)).Reverse())
            Dim checksum As UInt16 = GetCRC16Checksum(message.ToArray())
            message.AddRange(BitConverter.GetBytes(checksum).Reverse())


            byteData = EncodeBinary(message.ToArray())
            _binaryMessageCounter += 1
            Console.WriteLine(_binaryMessageCounter.ToString() + ". (New) VALVOBEXMessage = " + String.Join(":", byteData.Select(Function(e1) e1.ToString()).ToArray()) + " | " + machineID + "#" + colorIndex.ToString() + "#" + lati.ToString() + "#" + longi.ToString() + "#" + timespan.ToString() + "#" + checksum.ToString())

        Else
            ' Locations without "#" go out as UTF-8 text ending in CR.
            byteData = Text.Encoding.UTF8.GetBytes(location + vbCr)
        End If

        WriteAll(byteData)
        _writeBackgroudWorker.ReportProgress(0, Nothing)
    End Sub

    ''' <summary>
    ''' Writes every byte to the serial port, going on from where a partial write stopped; a
    ''' failed or empty write throws.
    ''' </summary>
    Private Shared Sub WriteAll(ByVal byteData() As Byte)
        Dim dataToSend As Integer = byteData.Length
        While dataToSend > 0
            Dim sent As Integer = 0
            Dim writeResult As Integer = _serialClient.Write(byteData, sent)
            If writeResult <> 0 OrElse sent <= 0 Then
                Throw New IO.IOException("Serial write failed: 0x" + writeResult.ToString("X8"))
            End If
            dataToSend -= sent
            ' Only the bytes not yet accepted are passed to the next Write.
            byteData = byteData.Skip(sent).ToArray()
        End While
    End Sub

    Private Shared Function GetCRC16Checksum(ByVal c As Byte()) As UInt16
        ' The lookup table is rebuilt on every call: polynomial 0x1021 (4129), start value 0,
        ' processing the most significant bit first.
        Dim crcTable(0 To 255) As UInt16
        Dim genPoly As UInt16 = 4129
        Dim intCRC As UInt16 = 0
        For intC As Integer = 0 To crcTable.Length - 1
            Dim intCRCa As UInt16 = 0
            Dim intCa As UInt16 = (intC << 8)
            For i As Integer = 0 To 7
                ' The condition is nonzero exactly when the top bit of the combined value is set.
                If ((intCRCa Xor intCa) And 32768US) Then
                    intCRCa = (intCRCa << 1) Xor genPoly
                Else
                    intCRCa = intCRCa << 1
                End If
                intCa = intCa << 1
            Next
            crcTable(intC) = intCRCa
        Next
        For i As Integer = 0 To c.Length - 1
            ' In VB And binds tighter than Xor, so the index is (intCRC >> 8) Xor the byte, which
            ' always stays within 0 to 255. The UInt16 shift left discards the high bits.
            intCRC = (intCRC << 8) Xor (crcTable((intCRC >> 8) Xor c(i) And 255))
        Next
        Return intCRC
    End Function

    Private Shared Sub SendMessage(ByVal message As String)

        ' Frames are STX, machine ID, "#", message and CR. Machine is set by Start, so Start must
        ' run first. These writes skip the hold-off.
        Dim msg = wclCommConst.STX + machine.ToString() + "#" + message

        Dim byteData() As Byte = Text.Encoding.UTF8.GetBytes(msg + wclCommConst.CR)
        WriteAll(byteData)
    End Sub

    Private Shared Sub SendHData(ByVal message As String)

        While _isRunning AndAlso (Now - _lastCommand) < New TimeSpan(0, 0, 5)
            Threading.Thread.Sleep(200)
        End While
        ' The "HD" prefix is the same marker that NewMessageReceived checks for on incoming
        ' frames.
        Dim byteData() As Byte = Text.Encoding.UTF8.GetBytes("HD" + message + wclCommConst.CR)
        WriteAll(byteData)
    End Sub

End Class
End Namespace
