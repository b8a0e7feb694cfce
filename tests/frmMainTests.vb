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
        Dim serving As New Threading.Thread(Sub()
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
End Class
