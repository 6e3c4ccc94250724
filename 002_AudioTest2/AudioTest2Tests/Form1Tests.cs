using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Audio_Test2;
using NAudio.Wave;
using TETRAinfoTests;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class Form1Tests
{
    // A folder of device files that is also the working folder, where Form1 writes its recordings.
    private static string DeviceFolder()
    {
        string dir = Path.Combine(Path.GetTempPath(), "AudioTest2Tests" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        Environment.SetEnvironmentVariable("AUDIOTEST_DEVICES", dir);
        Environment.CurrentDirectory = dir;
        return dir;
    }

    private static byte[] MakeWave(string file, int channels, Func<int, byte> sample, int bytes)
    {
        var data = Enumerable.Range(0, bytes).Select(sample).ToArray();
        using (var w = new WaveFileWriter(file, new WaveFormat(8000, 8, channels))) w.Write(data, 0, data.Length);
        return data;
    }

    private static byte[] Samples(string file)
    {
        using var r = new WaveFileReader(file);
        var b = new byte[r.Length];
        return b.Take(r.Read(b, 0, b.Length)).ToArray();
    }

    private static bool Holds(byte[] all, byte[] part) =>
        Enumerable.Range(0, all.Length - part.Length + 1).Any(i => all.Skip(i).Take(part.Length).SequenceEqual(part));

    [Fact]
    public void StartListsDevicesAndRecordingSplitsTheChosenDevicesChannels()
    {
        string dir = DeviceFolder();
        MakeWave(Path.Combine(dir, "Funk A.wav"), 2, i => 128, 8000);
        var stereo = MakeWave(Path.Combine(dir, "Funk B.wav"), 2, i => (byte)(i % 2 == 0 ? 20 + i / 2 % 100 : 230 - i / 2 % 50), 8000);
        UiThread.Run(() =>
        {
            var f = new Form1();
            f.Show();
            Assert.Contains("0=Funk A.wav (2 Ch)\r\n1=Funk B.wav (2 Ch)", f.txtDev.Text);
            var combo = (ComboBox)f.Controls["comboWasapiDevices"];
            Assert.Equal("Funk A.wav", combo.Text);
            combo.SelectedIndex = 1;

            f.Button1.PerformClick();
            Assert.True(UiThread.WaitFor(() => f.pb1.Image != null, 5));
            UiThread.WaitFor(() => false, 0.8);
            f.Button2.PerformClick();
            Assert.Equal("Dev 1", f.LblDev.Text);
            Assert.Equal(stereo.Where((b, i) => i % 2 == 0), Samples("TestL_Dev1_Ch0.wav"));
            Assert.Equal(stereo.Where((b, i) => i % 2 == 1), Samples("TestR_Dev1_Ch1.wav"));
            f.Close();
        });
    }

    [Fact]
    public void StreamsAreInflatedPlayedCountedResetAndDisconnected()
    {
        string dir = DeviceFolder();
        var one = MakeWave(Path.Combine(dir, "stream1.in"), 1, i => (byte)(30 + i % 90), 4000);
        var two = MakeWave(Path.Combine(dir, "stream2.in"), 1, i => (byte)(250 - i % 70), 4000);
        UiThread.Run(() =>
        {
            using var server = new LiveServerProcess("3050 --stream1 \"" + Path.Combine(dir, "stream1.in") + "\" --stream2 \"" + Path.Combine(dir, "stream2.in") + "\"");
            var f = new Form1();
            f.Show();
            f.Button3.PerformClick();
            f.TCAudioCl1.Connect("127.0.0.1", 3050);
            f.TCAudioCl2.Connect("127.0.0.1", 3050);
            Assert.True(UiThread.WaitFor(() => f.B1 == 4000 && f.B2 == 4000, 10), server.Output);
            Assert.True(server.HasPrinted("GET /stream.low.1") && server.HasPrinted("GET /stream.low.2"));
            Assert.Equal(Microsoft.VisualBasic.Strings.Format((double)f.T1 / f.B1 * 100.0, "00.000"), f.Label1.Text);
            Assert.NotEqual("____", f.Label2.Text);
            UiThread.WaitFor(() => false, 0.8);
            f.Button3.PerformClick();

            var played = Directory.GetFiles(dir, "WaveOut*.wav").OrderBy(File.GetLastWriteTime).Select(Samples).ToList();
            Assert.Contains(played, p => Holds(p, one.Take(800).ToArray()));
            Assert.Contains(played, p => Holds(p, two.Skip(3200).ToArray()));

            f.Button5.PerformClick();
            Assert.Equal(new long[] { 0, 0, 0, 0 }, new[] { f.B1, f.T1, f.B2, f.T2 });

            server.Send("close");
            Assert.True(UiThread.WaitFor(() => f.txtDev.Text.Contains("Getrennt!") && f.txtDev.Text.Contains("Getrennt2!")));
            f.Close();
        });
    }
}
