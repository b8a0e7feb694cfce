' A plain stand-in for the label-print server that frmMain talks to: it renders no layout and
' drives no printer. It listens on 127.0.0.1:1024 and answers OP, GS, MC and GC, one request a
' connection, in frames of STX, tab-separated fields and ETX, computing each answer from the
' request. OP writes its records to this console instead of printing them, and the printer
' command that GC returns is the stand-in's own plain text, not a real printer language.
Public Module LabelPrintServer

    ' Codes of its own for the requests it can't serve.
    Const NO_LAYOUT As Integer = 1
    Const NO_DATA_FILE As Integer = 2
    Const UNKNOWN_JOB As Integer = 3
    Const NO_SUCH_RECORD As Integer = 4
    Const BAD_REQUEST As Integer = 9

    Class Job
        Public Layout As String
        Public Param As String
        Public ReturnType As String
        Public Records As String()
        ' Polls so far, by record number (0 for GS).
        Public Polls As New Dictionary(Of Integer, Integer)
    End Class

    ReadOnly jobs As New Dictionary(Of String, Job)
    ReadOnly enc As Encoding = Encoding.UTF8

    Sub Main()
        Dim listener As New TcpListener(IPAddress.Loopback, 1024)
        listener.Start()
        Console.WriteLine("Label-print server stand-in listening on 127.0.0.1:1024")
        Serve(listener)
    End Sub

    ' Answers each connection's request until the listener is stopped.
    Public Sub Serve(ByVal listener As TcpListener)
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), ns As NetworkStream = client.GetStream()
                Dim request As New MemoryStream()
                Dim b As Integer = ns.ReadByte()
                Do While b >= 0 AndAlso b <> 3
                    If b <> 2 Then request.WriteByte(CByte(b))
                    b = ns.ReadByte()
                Loop
                Dim fields As String() = enc.GetString(request.ToArray()).Split(Chr(9))
                Dim reply As Byte()
                Try
                    reply = Answer(fields)
                Catch ex As Exception
                    reply = Frame(fields(0), BAD_REQUEST, "", 0)
                End Try
                ns.Write(reply, 0, reply.Length)
            End Using
        Loop
    End Sub

    Function Answer(ByVal f As String()) As Byte()
        Dim job As Job = Nothing
        Select Case f(0)
            Case "OP", "MC"
                ' layout file, data type, data, parameter, then the printer driver (OP) or C0/C1 (MC)
                If f(1) = "" Then Return Frame(f(0), NO_LAYOUT, "", 0)
                Dim records As String() = {f(3)}
                If f(2) = "1" Then
                    If Not File.Exists(f(3)) Then Return Frame(f(0), NO_DATA_FILE, "", 0)
                    records = File.ReadAllLines(f(3))
                End If
                Dim id As String = "JOB" & CStr(jobs.Count + 1)
                jobs(id) = New Job With {.Layout = f(1), .Param = f(4), .ReturnType = f(5), .Records = records}
                If f(0) = "OP" Then
                    For i As Integer = 1 To records.Length
                        Console.WriteLine("{0} record {1}: layout {2}, data {3}, parameter {4}, printer {5}", id, i, f(1), records(i - 1), f(4), f(5))
                    Next
                End If
                Return Frame(f(0), 0, id, records.Length)
            Case "GS"
                ' job id, record number
                If Not jobs.TryGetValue(f(1), job) Then Return Frame("GS", UNKNOWN_JOB, f(1), f(2))
                Return Frame("GS", Poll(job, 0), f(1), f(2))
            Case "GC"
                ' job id, record number: the command of that record follows once it is made
                Dim i As Integer = CInt(f(2))
                Dim code As Integer
                If Not jobs.TryGetValue(f(1), job) Then
                    code = UNKNOWN_JOB
                ElseIf i < 1 Or i > job.Records.Length Then
                    code = NO_SUCH_RECORD
                Else
                    code = Poll(job, i)
                End If
                Dim command As Byte() = If(code = 0, MakeCommand(job, i), New Byte() {})
                If job IsNot Nothing AndAlso job.ReturnType = "C1" Then
                    Return Frame("GC", code, f(1), i, Convert.ToBase64String(command))
                End If
                Return Frame("GC", code, f(1), i, command.Length).Concat(command).ToArray()
        End Select
        Return Frame(f(0), BAD_REQUEST, "", 0)
    End Function

    ' The first poll of a job or record answers 6 (still running), every later one 0.
    Function Poll(ByVal job As Job, ByVal record As Integer) As Integer
        Dim count As Integer
        job.Polls.TryGetValue(record, count)
        job.Polls(record) = count + 1
        Return If(count = 0, 6, 0)
    End Function

    ' The stand-in's own printer command: the layout, a line for each field of the record, the
    ' parameter, then PRINT.
    Function MakeCommand(ByVal job As Job, ByVal i As Integer) As Byte()
        Dim text As New StringBuilder("LAYOUT " & job.Layout & vbCrLf)
        For Each field As String In job.Records(i - 1).Split(","c)
            text.Append("FIELD " & field & vbCrLf)
        Next
        text.Append("PARAM " & job.Param & vbCrLf & "PRINT" & vbCrLf)
        Return enc.GetBytes(text.ToString())
    End Function

    Function Frame(ByVal ParamArray fields As Object()) As Byte()
        Return enc.GetBytes(Chr(2) & String.Join(Chr(9), fields) & Chr(3))
    End Function
End Module
