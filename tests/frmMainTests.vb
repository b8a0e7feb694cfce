' Each test drives frmMain as the program creates it; they run one at a time, since the print jobs
' share port 1024 with the label-print server stand-in that they serve from this process.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class frmMainTests
    Implements IDisposable

    ReadOnly form As New frmMain()
    ' Each closed message box as "title: text", and the file the save dialog was given, if any.
    ReadOnly messages As New List(Of String)
    ReadOnly savePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
    Dim saveOffered As Boolean
    Dim listener As TcpListener

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        If listener IsNot Nothing Then listener.Stop()
        File.Delete(savePath)
    End Sub

    ' Serves the stand-in or, where replies are given, each connection the next reply in its
    ' pieces, which "|" separates and 200 ms pass before.
    Sub StartServer(ByVal ParamArray replies As String())
        If listener IsNot Nothing Then listener.Stop()
        Dim server As New TcpListener(IPAddress.Loopback, 1024)
        listener = server
        server.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        server.Start()
        Dim serving As New Threading.Thread(
            Sub()
                Try
                    If replies.Length = 0 Then LabelPrintServer.LabelPrintServer.Serve(server)
                    For Each reply As String In replies
                        Using client As TcpClient = server.AcceptTcpClient(), ns As NetworkStream = client.GetStream()
                            ns.Read(New Byte(1023) {}, 0, 1024)
                            For Each piece As String In reply.Split("|"c)
                                Threading.Thread.Sleep(200)
                                Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(piece)
                                ns.Write(bytes, 0, bytes.Length)
                            Next
                        End Using
                    Next
                    server.Stop()
                Catch ex As Exception
                    ' the listener was stopped
                End Try
            End Sub)
        serving.IsBackground = True
        serving.Start()
    End Sub

    ' Clicks the button; while its job runs, a timer presses the AcceptButton of each modal
    ' window it opens, after giving the save dialog savePath.
    Sub Click(ByVal button As Button)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, AddressOf CloseModalWindows
            timer.Start()
            button.PerformClick()
        End Using
    End Sub

    Sub CloseModalWindows(ByVal sender As Object, ByVal e As EventArgs)
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If window.Modal AndAlso window.AcceptButton IsNot Nothing Then
                ' Mono's message box form keeps its text in this field; the save dialog has none.
                Dim text As FieldInfo = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text Is Nothing Then
                    saveOffered = True
                    window.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "PrinterCommand.bin").Text = savePath
                Else
                    messages.Add(window.Text & ": " & CStr(text.GetValue(window)))
                End If
                window.AcceptButton.PerformClick()
            End If
        Next
    End Sub

    Function Replies() As String()
        Return form.txtResponse.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub OpensWithItsDefaults()
        Assert.Equal("sample1.mllayx", form.txtSLayoutFile.Text)
        Assert.Equal("sample1.mllayx", form.txtCLayoutFile.Text)
        Assert.Equal(0, form.cmbSType.SelectedIndex)
        Assert.Equal(0, form.cmbCType.SelectedIndex)
        Assert.Equal("データ", form.Label3.Text)
        Assert.Equal("CL4NX-J 08,310123,49310123456,1", form.txtSData.Text)
        Assert.Equal("CL4NX-J 08,310123,49310123456,1", form.txtCData.Text)
        Assert.Equal("TELRIVIA CL4NX-J 203dpi", form.txtSPrinterDriver.Text)
        Assert.StartsWith("C0", form.cmbCCommandType.Text)
    End Sub

    <Fact>
    Public Sub ServerDataTypeRelabelsItsDataField()
        form.cmbSType.SelectedIndex = 1
        Assert.Equal("データファイル名", form.Label3.Text)
        form.cmbSType.SelectedIndex = 0
        Assert.Equal("データ", form.Label3.Text)
    End Sub

    <Fact>
    Public Sub ServerPrintPollsUntilDone()
        StartServer()
        Click(form.btnServerPrint)
        Dim r As String() = Replies()
        Assert.Matches("^OP\t0\t(\w+)\t1$", r(0))
        Dim id As String = r(0).Split(Chr(9))(2)
        Assert.Equal({"GS" & vbTab & "6" & vbTab & id & vbTab & "1", "GS" & vbTab & "0" & vbTab & id & vbTab & "1"}, r.Skip(1))
        Assert.EndsWith(": 発行完了", messages.Single())
        ' No connection to the server is left open once the job is done.
        Assert.DoesNotContain(File.ReadAllLines("/proc/net/tcp"), Function(l) l.Contains(":0400 08 "))
    End Sub

    <Fact>
    Public Sub ClientPrintC0SavesTheCommandsOfAllRecords()
        Dim csv As String = Path.GetTempFileName()
        File.WriteAllLines(csv, {"A1,B1", "A2,B2"})
        form.cmbCType.SelectedIndex = 1
        form.txtCData.Text = csv
        StartServer()
        Click(form.btnCliantPrint)
        File.Delete(csv)
        Assert.True(saveOffered)
        Assert.Matches("(?s)^LAYOUT sample1\.mllayx\r\n.*A1.*B1.*PRINT\r\nLAYOUT .*A2.*B2.*PRINT\r\n$", File.ReadAllText(savePath))
        ' A reply that arrives in pieces is read whole.
        File.Delete(savePath)
        StartServer(Chr(2) & "MC" & vbTab & "0" & vbTab & "J1" & vbTab & "1" & Chr(3),
                    Chr(2) & "GC" & vbTab & "0" & vbTab & "J1" & vbTab & "1" & vbTab & "3|" & Chr(3) & "AB|C")
        Click(form.btnCliantPrint)
        Assert.Equal("ABC", File.ReadAllText(savePath))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub ClientPrintC1ShowsTheCommandsAsBase64()
        form.cmbCCommandType.SelectedIndex = 1
        StartServer()
        Click(form.btnCliantPrint)
        Dim command As String = Replies().Last().Split(Chr(9))(4)
        Assert.Contains("FIELD 49310123456", Text.Encoding.UTF8.GetString(Convert.FromBase64String(command)))
        Assert.False(saveOffered)
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub JobsEndWithTheirErrorMessages()
        StartServer()
        form.txtSLayoutFile.Text = ""
        Click(form.btnServerPrint)
        form.cmbCType.SelectedIndex = 1
        form.txtCData.Text = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        Click(form.btnCliantPrint)
        Assert.Equal(1, Replies().Length)
        listener.Stop()
        Click(form.btnServerPrint)
        Assert.Empty(Replies())
        ' A reply with a field that can't be read, and a C0 command without its byte count.
        StartServer(Chr(2) & "OP" & vbTab & "0" & vbTab & "J1" & vbTab & "x" & Chr(3))
        Click(form.btnServerPrint)
        StartServer(Chr(2) & "MC" & vbTab & "0" & vbTab & "J1" & vbTab & "1" & Chr(3),
                    Chr(2) & "GC" & vbTab & "0" & vbTab & "J1" & vbTab & "1" & vbTab & "x" & Chr(3))
        Click(form.btnCliantPrint)
        Assert.False(saveOffered)
        Assert.Collection(messages,
                          Sub(m) Assert.Matches("^.*: 発行処理エラー\(Output\)\r\n[1-9]\d*$", m),
                          Sub(m) Assert.Matches("^.*: 発行処理エラー\(MakeCommand\)\r\n[1-9]\d*$", m),
                          Sub(m) Assert.StartsWith("サーバ接続エラー: ", m),
                          Sub(m) Assert.StartsWith("レスポンス受信エラー: ", m),
                          Sub(m) Assert.StartsWith("レスポンス受信エラー: ", m))
    End Sub
End Class
