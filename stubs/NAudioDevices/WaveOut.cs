// Stand-in for NAudio.WinMM's WaveOut: plays its provider in real time into a WAV file of its own
// (WaveOut1.wav, WaveOut2.wav, ... in the SoundDevices folder), so what was played can be heard
// and measured. Stop closes the file.
using System;
using System.IO;
using System.Threading;

namespace NAudio.Wave
{
    public class WaveOut : IWavePlayer
    {
        private static int count;
        private IWaveProvider provider;
        private WaveFileWriter file;
        private Thread player;

        public float Volume { get; set; } = 1f;
        public PlaybackState PlaybackState { get; private set; } = PlaybackState.Stopped;
        public WaveFormat OutputWaveFormat => provider?.WaveFormat;
        public event EventHandler<StoppedEventArgs> PlaybackStopped;

        public void Init(IWaveProvider waveProvider)
        {
            provider = waveProvider;
            Directory.CreateDirectory(SoundDevices.Folder);
            file = new WaveFileWriter(Path.Combine(SoundDevices.Folder, "WaveOut" + Interlocked.Increment(ref count) + ".wav"), provider.WaveFormat);
        }

        public void Play()
        {
            if (PlaybackState == PlaybackState.Playing) return;
            PlaybackState = PlaybackState.Playing;
            player = new Thread(() =>
            {
                var clock = System.Diagnostics.Stopwatch.StartNew();
                int size = provider.WaveFormat.AverageBytesPerSecond / 10;
                var buffer = new byte[size];
                for (int n = 1; PlaybackState == PlaybackState.Playing; n++)
                {
                    int read = provider.Read(buffer, 0, size);
                    lock (file) file.Write(buffer, 0, read);
                    int wait = n * 100 - (int)clock.ElapsedMilliseconds;
                    if (wait > 0) Thread.Sleep(wait);
                }
            }) { IsBackground = true };
            player.Start();
        }

        public void Pause() => PlaybackState = PlaybackState.Paused;

        public void Stop()
        {
            PlaybackState = PlaybackState.Stopped;
            player?.Join();
            lock (file) file.Dispose();
            PlaybackStopped?.Invoke(this, new StoppedEventArgs());
        }

        public void Dispose()
        {
            if (PlaybackState != PlaybackState.Stopped) Stop();
        }
    }
}
