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

    Sub StartServer()
        listener = New TcpListener(IPAddress.Loopback, 1024)
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        Dim serving As New Threading.Thread(
            Sub()
                Try
                    LabelPrintServer.LabelPrintServer.Serve(listener)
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
        Assert.Collection(messages,
                          Sub(m) Assert.Matches("^.*: 発行処理エラー\(Output\)\r\n[1-9]\d*$", m),
                          Sub(m) Assert.Matches("^.*: 発行処理エラー\(MakeCommand\)\r\n[1-9]\d*$", m),
                          Sub(m) Assert.StartsWith("サーバ接続エラー: ", m))
    End Sub
End Class
