Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports NAudio.Wave
Imports WindowsApplication1
Imports Xunit

''' <summary>
''' xUnit makes a new instance for each test, so the constructor runs once per test and each test
''' works in its own temporary directory with its own random input.
''' </summary>
Public Class Form1Tests
    ' Five seconds of random 16-bit samples at 8000 Hz, mono, for the microphone stand-in.
    Private ReadOnly input(79999) As Byte

    Public Sub New()
        ' Switching the current directory makes the relative names in.raw, asound.conf, played.raw
        ' and Mic.wav land in that fresh directory.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        Call New Random().NextBytes(input)
        File.WriteAllBytes("in.raw", input)
        ' WaveIn reads its samples from the file this variable names, so the recorded bytes can be
        ' checked against input.
        Environment.SetEnvironmentVariable("MIC_INPUT", Path.GetFullPath("in.raw"))
    End Sub

    <Fact>
    Public Sub RecordsTheMicrophoneIntoMicWav()
        Dim form As New Form1()
        form.Show()
        ' Playing stays disabled until a recording exists.
        Assert.False(form.Controls("Button2").Enabled)

        Dim samples = Record(form)

        Assert.NotEmpty(samples)
        ' Random bytes make any dropped, shifted or reordered buffer show up as a mismatch. Only a
        ' prefix is compared: about two seconds at 16000 bytes per second is roughly 32000 of the
        ' 80000 input bytes.
        Assert.Equal(input.Take(samples.Length), samples)
        Assert.True(form.Controls("Button2").Enabled)
        Assert.Equal("Начать запись", form.Controls("Button1").Text)
    End Sub

    <Fact>
    Public Sub PlaysMicWavToTheSoundDevice()
        Dim played = Path.GetFullPath("played.raw")
        ' The default ALSA device writes every played byte raw into played.raw and sends its
        ' output to a null device.
        File.WriteAllText("asound.conf", "pcm.!default { type file slave.pcm { type null } file """ & played & """ format raw }")
        Environment.SetEnvironmentVariable("ALSA_CONFIG_PATH", Path.GetFullPath("asound.conf"))
        Dim form As New Form1()
        form.Show()
        Dim samples = Record(form)

        CType(form.Controls("Button2"), Button).PerformClick()

        ' 1600 bytes is 0.1 s of 8000 Hz 16-bit mono.
        WaitFor(Function() File.Exists(played) AndAlso New FileInfo(played).Length >= 1600)
        Dim sound = File.ReadAllBytes(played)
        Assert.NotEmpty(sound)
        Assert.Equal(samples.Take(sound.Length), sound)
    End Sub

    ' Starts and stops a recording of about two seconds and returns the samples that Mic.wav holds
    ' once it is closed.
    Private Shared Function Record(form As Form1) As Byte()
        Dim button = CType(form.Controls("Button1"), Button)
        button.PerformClick()
        Dim stopAt = DateTime.Now.AddSeconds(2)
        ' WaitFor keeps pumping the form's messages during the two seconds, which a plain
        ' Thread.Sleep would not.
        WaitFor(Function() DateTime.Now > stopAt)
        button.PerformClick()
        Dim samples As Byte() = Nothing
        WaitFor(Function()
                    Try
                        Using reader As New WaveFileReader("Mic.wav")
                            Assert.Equal(New WaveFormat(8000, 16, 1), reader.WaveFormat)
                            ReDim samples(CInt(reader.Length) - 1)
                            reader.Read(samples, 0, samples.Length)
                        End Using
                    Catch ex As FormatException ' Mic.wav gets its header when the recording is closed
                    End Try
                    ' While a FormatException leaves samples as Nothing, WaitFor retries until
                    ' Form1 has closed Mic.wav.
                    Return samples IsNot Nothing
                End Function)
        Return samples
    End Function

    ' Lets the form handle its messages until done, for at most ten seconds.
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim deadline = DateTime.Now.AddSeconds(10)
        ' On timeout it returns quietly, and the caller's assertions then fail.
        While Not done() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub
End Class
