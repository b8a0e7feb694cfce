Imports System.Net.Sockets
Imports System.Text
Imports System.IO

Public Class frmMain

    ''' <summary>
    ''' サーバーのIPアドレス
    ''' </summary>
    ''' <remarks></remarks>
    Const SERVER_IP As String = "127.0.0.1"
    ''' <summary>
    ''' サーバーのポート番号
    ''' </summary>
    ''' <remarks></remarks>
    Const SERVER_PORT As Integer = 1024

    ''' <summary>
    ''' The same encoding builds requests and decodes replies.
    ''' </summary>
    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")

    '===========================================================================
    ' Cliant Response Data
    '===========================================================================
    Structure ResponseData
        Dim commandType As String               ' コマンド種類
        Dim responseCode As Integer             ' レスポンスコード
        Dim idNumber As String                  ' IDナンバー
        Dim recordNumber As Integer             ' レコード番号
        Dim printerCommandText As String        ' プリンタコマンドサイズ(Text)
        ''' <summary>
        ''' This is set only for GC replies whose size field is numeric.
        ''' </summary>
        Dim printerCommand() As Byte            ' プリンタコマンド
    End Structure

    ' フォームロードイベント
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' サーバ発行セット
        Me.txtSLayoutFile.Text = "sample1.mllayx"
        ' Setting index 0 raises SelectedIndexChanged, which sets Label3 to match.
        Me.cmbSType.SelectedIndex = 0
        Me.txtSData.Text = "CL4NX-J 08,310123,49310123456,1"
        Me.txtSParam.Text = ""
        Me.txtSPrinterDriver.Text = "TELRIVIA CL4NX-J 203dpi"

        ' クライアント発行セット
        Me.txtCLayoutFile.Text = "sample1.mllayx"
        Me.cmbCType.SelectedIndex = 0
        Me.txtCData.Text = "CL4NX-J 08,310123,49310123456,1"
        Me.txtCParam.Text = ""
        Me.cmbCCommandType.SelectedIndex = 0
    End Sub

    ' データ種類選択変更イベント
    Private Sub cmbSType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSType.SelectedIndexChanged

        ' The same index is sent as the data type field in the OP request.
        Select Case Me.cmbSType.SelectedIndex
            Case 0
                Me.Label3.Text = "データ"
            Case 1
                Me.Label3.Text = "データファイル名"
        End Select
    End Sub

    ' サーバ発行処理実行
    Private Sub btnServerPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServerPrint.Click

        ' The buttons stay disabled because TCPCliant calls DoEvents, which could otherwise run a
        ' second click inside this one.
        Me.btnServerPrint.Enabled = False
        Me.btnCliantPrint.Enabled = False
        Me.txtResponse.Text = ""
        ' Refresh paints the cleared box before the blocking socket calls.
        Me.Refresh()
        Call ServerPrint()
        Me.btnServerPrint.Enabled = True
        Me.btnCliantPrint.Enabled = True
    End Sub

    ''' <summary>
    ''' サーバ発行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ServerPrint()
        ' サーバ発行リクエスト実行
        Dim sendText As String
        ' Frame layout is STX, then tab-separated fields, then ETX. The data type field is the
        ' combo index: 0 for CSV data, 1 for CSV file.
        sendText = Chr(2) & "OP" & Chr(9) _
        & Me.txtSLayoutFile.Text & Chr(9) _
        & CStr(Me.cmbSType.SelectedIndex) & Chr(9) _
        & Me.txtSData.Text & Chr(9) _
        & Me.txtSParam.Text & Chr(9) _
        & Me.txtSPrinterDriver.Text & Chr(3)

        Dim res As ResponseData

        ' TCPCliant has already shown any error itself. It returns commandType "" on failure.
        res = Me.TCPCliant(Me.enc.GetBytes(sendText))

        ' 発行結果をコマンドタイプＯＰの場合はサーバ発行リクエスト実行
        ' if it is a command type OP, it sends a command server to echo such as "\u0002OP\tsample1.mllayx\t0\tProduct,120,1\t\tTOSHIBA TEC B-SX4T-TS24-JP\u0003"
        If res.commandType = "" Then
            ' 処理するデータのない場合 do nothing if there is no data
        Else
            ' 発行結果エラー
            If res.responseCode <> 0 Then
                MsgBox("発行処理エラー(Output)" & vbCrLf & CStr(res.responseCode))
            Else
                ' サーバ発行成功
                ' Sleep 300ms 
                System.Threading.Thread.Sleep(300)

                ' ステータス取得リクエスト実行
                sendText = Chr(2) & "GS" & Chr(9) _
                & res.idNumber & Chr(9) _
                & CStr(res.recordNumber) & Chr(3)

                ' The job is polled with the id and record number from the OP reply until code 0.
                ' Codes 6 and 60 mean the job is still running.
                Do
                    ' ステータス取得リクエスト実行
                    ' Execute status request command such as "\u0002GS\t1878_20111011142353_1\t0\u0003"
                    res = Me.TCPCliant(Me.enc.GetBytes(sendText))

                    ' 返却処理なし(設定不備の場合)
                    If res.commandType = "" Then
                        Exit Do
                    End If

                    ' ステータス取得コマンド正常終了(00 = OK)
                    If res.responseCode = 0 Then
                        MsgBox("発行完了")
                        Exit Do
                    End If

                    ' ステータス取得コマンド実行中のばあいはリトライ
                    If res.responseCode = 6 Or res.responseCode = 60 Then
                        ' continue
                    Else
                        ' ステータス取得コマンド失敗
                        MsgBox("発行処理エラー(GetStatus)" & vbCrLf & CStr(res.responseCode))
                        Exit Do
                    End If
                Loop

            End If

        End If
    End Sub

    ' クライアント発行処理実行
    Private Sub btnCliantPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCliantPrint.Click
        ' The buttons stay disabled for the same re-entry reason as the server button.
        Me.btnServerPrint.Enabled = False
        Me.btnCliantPrint.Enabled = False
        Me.txtResponse.Text = ""
        Me.Refresh()

        Call CliantPrint()

        Me.btnServerPrint.Enabled = True
        Me.btnCliantPrint.Enabled = True
    End Sub

    ''' <summary>
    ''' クライアント発行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CliantPrint()
        ' クライアント発行リクエストの送信する文字列を生成
        ' making a string to send for echoing a client request such as:
        ' \u0002MC\tsample1.mllayx\t0\tProduct,120,0\t\tR\u0003
        Dim sendText As String
        ' The last field is the first two characters of the combo text, "C0" or "C1".
        sendText = Chr(2) & "MC" & Chr(9) _
        & Me.txtCLayoutFile.Text & Chr(9) _
        & CStr(Me.cmbCType.SelectedIndex) & Chr(9) _
        & Me.txtCData.Text & Chr(9) _
        & Me.txtCParam.Text & Chr(9) _
        & Me.cmbCCommandType.Text.Substring(0, 2) & Chr(3)

        Dim res As ResponseData
        res = Me.TCPCliant(Me.enc.GetBytes(sendText))

        ' 発行結果をコマンドタイプＭＣの場合はサーバ発行リクエスト実行
        ' if it is a command MC, it sends a status server command such as:
        ' \u0002GC\t1878_20111011093644_0\t1\u0003
        If res.commandType = "" Then
            ' 処理するデータのない場合
        ElseIf res.responseCode <> 0 Then
            ' 発行処理結果不正の場合
            MsgBox("発行処理エラー(MakeCommand)" & vbCrLf & CStr(res.responseCode))
        Else
            ' クライアント発行電文成功
            ' Sleep(300ms)
            System.Threading.Thread.Sleep(300)

            ' プリンタコマンド用の配列
            ' making an array for printer command
            Dim cmdBuffer() As Byte
            Dim cmdSize As Integer

            ' Upper bound -1 makes a zero-length array, so Length is 0 on the first append and an
            ' empty file can still be written.
            ReDim cmdBuffer(-1)


            ' The upper bound is read once, from the MC reply. After the first pass, res holds the
            ' last GC reply, so later requests send the id taken from that reply. With 0 records,
            ' nothing is fetched.
            For i As Integer = 1 To res.recordNumber

                ' 取得リクエスト送信
                ' making a request to send such as:
                ' \u0002GC\t1878_20111011093644_0\t1\u0003
                sendText = Chr(2) & "GC" & Chr(9) _
                & res.idNumber & Chr(9) _
                & i.ToString & Chr(3)

                ' Each record is polled until code 0. Codes 6 and 60 resend the same request; any
                ' other code ends the whole job.
                Do
                    res = Me.TCPCliant(Me.enc.GetBytes(sendText))

                    ' ポーリング処理中のエラー
                    If res.commandType = "" Then
                        ' TCPCliant has already shown its message, so the job simply stops and
                        ' nothing is saved.
                        Return
                    End If

                    ' ポーリング処理結果
                    If res.responseCode = 0 Then
                        ' ポーリング完了
                        Exit Do
                    End If

                    ' ポーリング実行中の場合はリトライ
                    If res.responseCode = 6 Or res.responseCode = 60 Then
                        ' continue 
                    Else
                        ' 発行処理結果不正
                        MsgBox("発行処理エラー(GetStatus)" & vbCrLf & CStr(res.responseCode))
                        Return
                    End If
                Loop

                ' 取得結果がバイナリ（コマンドタイプC0）の場合はコマンドの結合を行う（バイナリのままでは文字列は結合できないため）
                ' if the type of response is the binary, we have to connect the ByteStream because the binary data can't be connected as a string.
                If Me.cmbCCommandType.Text.Substring(0, 2) = "C0" Then
                    ' Only C0 replies are gathered here, so with C1 no file is offered.
                    ' A C0 reply whose size field is not a number holds no command.
                    If res.printerCommand Is Nothing Then
                        MsgBox(res.printerCommandText, MsgBoxStyle.Exclamation, "レスポンス受信エラー")
                        Return
                    End If
                    cmdSize = cmdBuffer.Length
                    ' cmdSize holds the old length and is the copy target. A 100-byte buffer plus
                    ' 40 new bytes gives upper bound 139, and the copy starts at index 100.
                    ReDim Preserve cmdBuffer(cmdBuffer.Length + res.printerCommand.Length - 1)
                    Array.Copy(res.printerCommand, 0, cmdBuffer, cmdSize, res.printerCommand.Length)
                End If
            Next

            ' ここでバイナリ出力のサンプルとしてファイル出力を行っていますが、ファイルサイズも大きいのでソケット通信などでのプリンタへの送信を推奨します。
            ' This sample code is writing a command stream to a file, but this code generates the big file
            ' We highly recommend you to use it as a socket programing connecting with printers.
            If Me.cmbCCommandType.Text.Substring(0, 2) = "C0" Then
                Dim saveFile As New System.Windows.Forms.SaveFileDialog()

                ' 保存先のファイル名
                ' setting a file name
                saveFile.FileName = "PrinterCommand.bin"
                ' 保存先のディレクトリ
                ' select a defult folder for saving
                saveFile.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
                ' [ファイルの種類]に表示するフィルタ
                ' setting the filter shown as the file type
                saveFile.Filter = "すべてのファイル(*.*)|*.*"
                ' ダイアログ ボックスのタイトル
                ' setting a caption only for this sample code.
                saveFile.Title = "サンプルのためプリンタコマンドをファイルへ保存します。"

                ' ダイアログを表示する (To display the dialog)
                If saveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' 書き込む文字列ファイル出力
                    ' file output 
                    System.IO.File.WriteAllBytes(saveFile.FileName, cmdBuffer)
                End If
            End If

            ' Refresh, Activate and Focus bring the form back after the save dialog.
            Me.Refresh()
            Me.Activate()
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' クライアント処理
    ''' </summary>
    ''' <param name="sendBytes">発行処理コマンド</param>
    ''' <returns>発行処理レスポンス構造体</returns>
    ''' <remarks></remarks>
    Private Function TCPCliant(ByVal sendBytes As Byte()) As ResponseData
        Dim ms As MemoryStream
        Dim ns As NetworkStream
        Dim resBytes As Byte()
        Dim resText As String = Nothing
        Dim resItems As String()
        Dim readLength As Integer

        ' コマンド種類セット
        ' setting a command type to define echoing response
        Dim cliantRes As New ResponseData

        Dim sClient As New System.Net.Sockets.TcpClient()
        ' An empty commandType is the only failure signal the callers check.
        cliantRes.commandType = ""

        ' サーバ接続
        ' connecting a socket
        Try
            sClient.Connect(SERVER_IP, SERVER_PORT)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "サーバ接続エラー")
            sClient.Close()
            Return cliantRes
        End Try

        ' リクエスト発行
        ' echoing a request data
        Try
            ' ネットワークストリーム取得
            ' getting a network stream
            ns = sClient.GetStream()
            ns.Write(sendBytes, 0, sendBytes.Length)
            ns.Flush()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "リクエスト送信エラー")
            sClient.Close()
            Return cliantRes
        End Try

        ' フォームをDoEvents（アプリケーションの間隙）
        Call System.Windows.Forms.Application.DoEvents()

        ' レスポンスの上限が2548byteのため都度取得(2048byte　ＭＬＶ５）
        ' response limit is 2548 byte.
        ms = New MemoryStream()
        ' An upper bound of 256 gives a 257-byte read buffer. A longer reply arrives over several
        ' reads.
        ReDim resBytes(256)
        ' A read that waits longer than 3000 ms throws. It is caught below and returns with
        ' commandType "".
        sClient.ReceiveTimeout = 3000

        Try
            ' Reading goes on while bytes are queued or the ETX has not come yet.
            Do
                ' レスポンスの取得
                readLength = ns.Read(resBytes, 0, resBytes.Length)

                ' レスポンスが受信できていない場合
                If readLength = 0 Then
                    MsgBox("サーバから切断されました。", MsgBoxStyle.Exclamation, "サーバ接続エラー")
                    Return cliantRes
                End If

                ' Bytesをストリームに書き込む
                ' memo the byte stream on a memory stream
                ms.Write(resBytes, 0, readLength)

                ' 受信データが残っているか調べる
                ' check if received data remains.
            Loop While ns.DataAvailable OrElse Array.IndexOf(ms.ToArray(), CByte(3)) < 0

            ' 受信したデータを文字列に変換
            ' changing this stream to a string
            resText = enc.GetString(ms.ToArray())

            ' 後ろの空データを除く
            ' cut the last space.
            resText = resText.Substring(1, resText.IndexOf(Chr(3)) - 1)

            ' 受信データのタブデータを元に配列を生成
            ' seperating the response string by the tab
            resItems = resText.Split(Chr(9))
            Me.txtResponse.AppendText(resText & vbCrLf & vbCrLf)

            ' 発行処理結果に設定
            ' setting property echoing result
            cliantRes.commandType = resItems(0)                     ' コマンド種類
            ' The reply fields are command, code, id and record number. CInt throws on a
            ' non-numeric field, which goes to the catch below.
            cliantRes.responseCode = CInt(resItems(1))              ' レスポンスコード
            cliantRes.idNumber = resItems(2)                        ' ＩＤナンバー
            cliantRes.recordNumber = CInt(resItems(3))              ' レコード番号

            ' ステータス取得レコード結果の場合はコマンド取得
            ' setting the binary command stream if the response is the GC request
            If cliantRes.commandType = "GC" Then
                ' For GC the fifth field is the byte count of the binary data that follows the
                ' ETX.
                cliantRes.printerCommandText = resItems(4)          ' コマンドサイズText
                If IsNumeric(cliantRes.printerCommandText) Then
                    ' VB ReDim takes an upper bound, so a size of 40 gives indexes 0 to 39, and a
                    ' size of 0 gives an empty array.
                    ReDim cliantRes.printerCommand(CInt(cliantRes.printerCommandText) - 1)
                    ' The binary part may come after the header, so reading goes on until all of
                    ' it is here or the server closes.
                    Do While readLength > 0 AndAlso ms.Length < resText.Length + 2 + CInt(cliantRes.printerCommandText)
                        readLength = ns.Read(resBytes, 0, resBytes.Length)
                        ms.Write(resBytes, 0, readLength)
                    Loop
                    ' The binary part starts right after the ETX: one byte of STX, the header,
                    ' then one byte of ETX, so the offset is header length + 2 (a 30-character
                    ' header puts the data at byte 32). This holds only while every header
                    ' character is one byte in UTF-8.
                    Array.Copy(ms.ToArray, resText.Length + 2, cliantRes.printerCommand, 0, CInt(cliantRes.printerCommandText))
                End If
            End If

            Return cliantRes
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "レスポンス受信エラー")

            ' 発行処理結果(コマンド取得エラー)
            ' Fields stored before the failure are not a reply, so commandType goes back to "".
            cliantRes.commandType = ""
            Return cliantRes
        Finally
            ' Closing the client also closes its stream.
            sClient.Close()
        End Try
    End Function
End Class
