' Filters dropped .NME files of NMEA sentences. For each file it writes a copy with "_new" before
' the extension and leaves out $GPGGA, $GPGLL and $GPRMC lines whose latitude field is empty. The
' drop handler passes the paths to a BackgroundWorker. DoWork reads each file line by line,
' reports a percentage from the characters consumed, and appends the kept lines. The progress and
' completion handlers update the UI, and closing the form requests cancellation.
Imports System.IO
Public Class Form1
    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim f() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        Label1.Text = "変換中"
        Me.Focus()

        ' The whole path array goes to one worker run, which handles the files in order.
        BackgroundWorker1.RunWorkerAsync(f)

    End Sub
  
    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' Drops are refused while the worker runs, because RunWorkerAsync throws if it is already
        ' busy.
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso Not BackgroundWorker1.IsBusy Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


   
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancellation support is turned on here so that CancelAsync does not throw. The form
        ' closes without waiting for the worker to stop.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.CancelAsync()
    End Sub
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This range matches the 0–100 values computed in DoWork.
        ProgressBar.Minimum = 0
        ProgressBar.Maximum = 100

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim s As String
        Dim fm() As String
        Dim strs() As String
        Dim fi As FileInfo
        Dim files() As String
        Dim fileName As String '対象のファイル名
        Dim p As Integer

        files = CType(e.Argument, String())

        Dim i As Integer
        For i = 0 To files.Length - 1
            Dim fileLength As Long = 0, numBytesRead As Long = 0
            ' The last piece of the backslash-split path is the bare file name.
            fm = files(i).Split("\".ToCharArray, 100)
            fileName = fm(fm.Length - 1)

            ' The match is case-sensitive and may occur anywhere in the name except at its start.
            If fileName.IndexOf(".NME") > 0 Then
                Dim reader As TextReader = My.Computer.FileSystem.OpenTextFileReader(files(i))
                fi = New FileInfo(files(i))
                fileLength = fi.Length
                Try
                    Dim st As String
                    st = files(i)
                    ' For example, C:\log\A.NME becomes C:\log\A_new.NME.
                    st = st.Insert(st.IndexOf(".NME"), "_new")
                    ' Output is appended one line at a time, so any earlier result is removed
                    ' first. Deleting a missing file does not throw.
                    File.Delete(st)
                    Do
                        s = reader.ReadLine()
                        ' Two is added for the CRLF that ReadLine strips, so the count is an
                        ' estimate.
                        If s IsNot Nothing Then numBytesRead += (s.Length + 2) ' \r\n
                        ' Min caps the result at 100. For example, 250 of 1000 gives 25, and an
                        ' empty file reports 100 at once.
                        p = If(fileLength > 0, CInt((Math.Min(numBytesRead, fileLength) * 100) / fileLength), 100)
                        BackgroundWorker1.ReportProgress(p)
                        If s IsNot Nothing Then
                            strs = s.Split(",".ToCharArray, 20)
                            ' In these sentences the tested field is the latitude: index 2 for
                            ' GGA, 1 for GLL and 3 for RMC.
                            If strs(0) = "$GPGGA" Then
                                '未測位だと空なので、空でなければ書き込む
                                If strs.Length > 2 AndAlso strs(2) <> "" Then
                                    ' Opened in append mode, as each line opens the file again; an
                                    ' earlier _new file was deleted before the first line.
                                    Using Writer As New StreamWriter(st, True) 'true=挿入、falseは上書き
                                        Writer.Write(s & vbCrLf)
                                    End Using
                                End If
                            ElseIf strs(0) = "$GPGLL" Then
                                '未測位だと空なので、空でなければ書き込む
                                If strs.Length > 1 AndAlso strs(1) <> "" Then
                                    Using Writer As New StreamWriter(st, True) 'true=挿入、falseは上書き
                                        Writer.Write(s & vbCrLf)

                                    End Using
                                End If
                            ElseIf strs(0) = "$GPRMC" Then
                                '未測位だと空なので、空でなければ書き込む
                                If strs.Length > 3 AndAlso strs(3) <> "" Then
                                    Using Writer As New StreamWriter(st, True) 'true=挿入、falseは上書き
                                        Writer.Write(s & vbCrLf)
                                    End Using
                                End If

                            Else  '上3行以外ももとノードに残す
                                Using Writer As New StreamWriter(st, True) 'true=挿入、falseは上書き
                                    Writer.Write(s & vbCrLf)
                                End Using
                            End If
                        End If

                        '中止
                        If BackgroundWorker1.CancellationPending Then
                            ' Cancellation is checked once per line. It leaves a partial _new file
                            ' and skips the remaining files, and the Finally block still closes
                            ' the reader.
                            e.Cancel = True
                            Exit Sub
                        End If
                    Loop While s IsNot Nothing
                Catch ex As Exception
                    ' After the message, the loop moves on to the next dropped file.
                    MsgBox("例外が発生しました。" & vbCrLf & ex.Message)
                Finally
                    reader.Close()
                End Try

            Else
                ' Other dropped files are still processed after this message.
                MsgBox("拡張子が[.NME]か確認して下さい。")
            End If
        Next
    End Sub
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If Not e.Error Is Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled = True Then
            MsgBox("処理の途中で終了しました。")
        Else

            MsgBox("処理は終了しました。")
            ' The label changes only on success, so after an error or cancellation it still reads
            ' 変換中.
            Label1.Text = "処理終了"
        End If
    End Sub

End Class
