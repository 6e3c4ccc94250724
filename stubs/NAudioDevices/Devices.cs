// Stand-in for NAudio's Windows-only sound devices (NAudio.WinMM and NAudio.Wasapi call winmm.dll
// and COM, which do not exist here). The devices are WAV files in one folder, named by the
// environment variable AUDIOTEST_DEVICES (default: the folder "devices" in the working folder):
// every *.wav there is a recording device (8 kHz, 8-bit, stereo PCM), in name order, except the
// files WaveOut*.wav, which are what the stand-in's WaveOut has played.
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace NAudio.Wave
{
    internal static class SoundDevices
    {
        public static string Folder =>
            System.Environment.GetEnvironmentVariable("AUDIOTEST_DEVICES") is { Length: > 0 } f ? f : "devices";

        public static List<string> RecordingFiles() =>
            Directory.Exists(Folder)
                ? Directory.GetFiles(Folder, "*.wav").Where(f => !Path.GetFileName(f).StartsWith("WaveOut")).OrderBy(f => f, System.StringComparer.Ordinal).ToList()
                : new List<string>();
    }
}

namespace NAudio.CoreAudioApi
{
    public enum DataFlow { Render, Capture, All }

    [System.Flags]
    public enum DeviceState { Active = 1, Disabled = 2, NotPresent = 4, Unplugged = 8, All = 15 }

    /// <summary>One capture endpoint: a device file, named by its full file name.</summary>
    public class MMDevice
    {
        public string FriendlyName { get; internal set; }

        public override string ToString() => FriendlyName;
    }

    public class MMDeviceEnumerator
    {
        public IEnumerable<MMDevice> EnumerateAudioEndPoints(DataFlow dataFlow, DeviceState dwStateMask) =>
            dataFlow == DataFlow.Render || (dwStateMask & DeviceState.Active) == 0
                ? Enumerable.Empty<MMDevice>()
                : NAudio.Wave.SoundDevices.RecordingFiles().Select(f => new MMDevice { FriendlyName = Path.GetFileName(f) });
    }
}
