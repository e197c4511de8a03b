' Records microphone audio to Mic.wav and plays it back. Button1 toggles capture: starting creates
' a WaveIn and a WaveFileWriter in one format, and stopping asks the device to stop, after which
' Wave_RecordingStopped disposes and clears both. The Record flag tells the click and closing
' handlers whether capture is running.
Imports NAudio.Wave
Imports System.IO


Public Class Form1
    Dim Wave As WaveIn
    Dim Writer As WaveFileWriter
    Dim FileName As String = "Mic.wav"
    Dim Record As Boolean = False
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Button2.Enabled = False
    End Sub
    ''' <summary>
    ''' Capture callbacks can arrive off the UI thread, so they are re-posted through BeginInvoke
    ''' and every write happens on the thread that also closes Writer.
    ''' </summary>
    Private Sub Wave_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New EventHandler(Of WaveInEventArgs)(AddressOf Wave_DataAvailable), sender, e)
        Else
            ' Only the first BytesRecorded bytes of the buffer hold new audio.
            Writer.Write(e.Buffer, 0, e.BytesRecorded)
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Record = True Then
            ' Stopping is asynchronous; the file is closed later, in Wave_RecordingStopped.
            Wave.StopRecording()
            Button2.Enabled = True
            sender.Text = "Начать запись"
            Record = False
        Else
            Wave = New WaveIn()
            Wave.DeviceNumber = 0
            'Запись с микрофона
            AddHandler Wave.DataAvailable, AddressOf Wave_DataAvailable
            AddHandler Wave.RecordingStopped, AddressOf Wave_RecordingStopped
            ' 8000 samples per second of 16-bit mono gives 16000 bytes of audio per second.
            Wave.WaveFormat = New WaveFormat(8000, 1) 'частота дискретизации 8000 Гц, 1 канал
            Writer = New WaveFileWriter(FileName, Wave.WaveFormat)
            Try
                Wave.StartRecording() 'Начинаем запись
            Catch
                ' Without a microphone the file is released, so that the next attempt can open it.
                Writer.Close()
                Throw
            End Try
            Button1.Text = "Остановить запись"
            Button2.Enabled = False
            Record = True
        End If

    End Sub

    Private Sub Wave_RecordingStopped(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New EventHandler(AddressOf Wave_RecordingStopped), sender, e)
        Else
            Wave.Dispose()
            Wave = Nothing
            ' Closing writes the final data length into the WAV header.
            Writer.Close()
            Writer = Nothing
        End If
        Record = False
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Record = True Then
            ' The window can't take the capture's late events, so the recording is stopped and Mic.wav
            ' completed here.
            RemoveHandler Wave.DataAvailable, AddressOf Wave_DataAvailable
            RemoveHandler Wave.RecordingStopped, AddressOf Wave_RecordingStopped
            ' Called from the UI thread, this takes the else branch and closes the file at once.
            Wave_RecordingStopped(Wave, EventArgs.Empty)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Проигрывание только что записанного файла
        My.Computer.Audio.Play(Directory.GetCurrentDirectory() & "\" & FileName)
    End Sub

End Class
