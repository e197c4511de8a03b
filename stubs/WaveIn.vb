' Stand-in for NAudio's WaveIn (package NAudio.WinForms), which the registry here does not serve and
' whose capture needs winmm.dll and a microphone. Instead of the microphone it reads raw samples in the
' WaveFormat that the caller sets from the file named by the environment variable MIC_INPUT: silence
' without it, or past its end.
Imports System.IO
Imports System.Threading

Namespace Global.NAudio.Wave
    Public Class WaveIn
        Public Property DeviceNumber As Integer
        Public Property WaveFormat As WaveFormat = New WaveFormat(8000, 1)
        Public Event DataAvailable As EventHandler(Of WaveInEventArgs)
        Public Event RecordingStopped As EventHandler(Of StoppedEventArgs)
        Private recording As Boolean

        Public Sub StartRecording()
            recording = True
            Dim capture As New Thread(AddressOf CaptureLoop)
            capture.IsBackground = True
            capture.Start()
        End Sub

        Public Sub StopRecording()
            recording = False
        End Sub

        Public Sub Dispose()
            StopRecording()
        End Sub

        ' Every 100 ms a new buffer of 100 ms of samples, then RecordingStopped once, after the last one.
        Private Sub CaptureLoop()
            Dim name = Environment.GetEnvironmentVariable("MIC_INPUT")
            Dim bytes = WaveFormat.AverageBytesPerSecond \ 10
            Using input As New BinaryReader(If(String.IsNullOrEmpty(name), Stream.Null, File.OpenRead(name)))
                While recording
                    Thread.Sleep(100)
                    Dim buffer = input.ReadBytes(bytes)
                    Array.Resize(buffer, bytes)
                    RaiseEvent DataAvailable(Me, New WaveInEventArgs(buffer, bytes))
                End While
            End Using
            RaiseEvent RecordingStopped(Me, New StoppedEventArgs())
        End Sub
    End Class
End Namespace
