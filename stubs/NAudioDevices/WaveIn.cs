// Stand-in for NAudio.WinMM's WaveIn and WaveInCapabilities: recording from a device file of
// SoundDevices (see Devices.cs), delivered in 0.1 s buffers in real time.
using System;
using System.IO;
using System.Threading;

namespace NAudio.Wave
{
    public struct WaveInCapabilities
    {
        public string ProductName { get; internal set; }
        public int Channels { get; internal set; }
    }

    public class WaveIn : IDisposable
    {
        private volatile bool recording;

        public int DeviceNumber { get; set; }
        public WaveFormat WaveFormat { get; set; } = new WaveFormat(8000, 16, 1);
        public event EventHandler<WaveInEventArgs> DataAvailable;

        public static int DeviceCount => SoundDevices.RecordingFiles().Count;

        /// <summary>ProductName is the file's name cut to 31 characters, as the Windows API cuts it.</summary>
        public static WaveInCapabilities GetCapabilities(int devNumber)
        {
            string file = SoundDevices.RecordingFiles()[devNumber];
            using var reader = new WaveFileReader(file);
            string name = Path.GetFileName(file);
            return new WaveInCapabilities { ProductName = name.Length > 31 ? name.Substring(0, 31) : name, Channels = reader.WaveFormat.Channels };
        }

        /// <summary>
        /// Reads the device's file on a thread of its own and raises DataAvailable through the
        /// SynchronizationContext of the thread that started it, as the real one does.
        /// </summary>
        public void StartRecording()
        {
            var context = SynchronizationContext.Current;
            var reader = new WaveFileReader(SoundDevices.RecordingFiles()[DeviceNumber]);
            recording = true;
            new Thread(() =>
            {
                var clock = System.Diagnostics.Stopwatch.StartNew();
                int size = reader.WaveFormat.AverageBytesPerSecond / 10;
                for (int n = 1; recording; n++)
                {
                    var buffer = new byte[size];
                    int read = reader.Read(buffer, 0, size);
                    if (read <= 0) break;
                    int wait = n * 100 - (int)clock.ElapsedMilliseconds;
                    if (wait > 0) Thread.Sleep(wait);
                    SendOrPostCallback raise = _ => { if (recording) DataAvailable?.Invoke(this, new WaveInEventArgs(buffer, read)); };
                    if (context != null) context.Post(raise, null); else raise(null);
                }
                reader.Dispose();
            }) { IsBackground = true }.Start();
        }

        public void StopRecording() => recording = false;

        public void Dispose() => recording = false;
    }
}
