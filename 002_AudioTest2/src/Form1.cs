namespace Audio_Test2;

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using NAudio.Wave;
using Microsoft.VisualBasic;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;

[DesignerGenerated()]
public class Form1 : Form
{
    public long B1 = 0L;
    public long T1 = 0L;
    public long B2 = 0L;
    public long T2 = 0L;
    public byte[] Silence;

    [AccessedThroughProperty("TCAudioCl1")]
    private TCPClientAHK _TCAudioCl1;
    private string RecDataOffenTCAudioCl1 = "";

    [AccessedThroughProperty("TCAudioCl2")]
    private TCPClientAHK _TCAudioCl2;
    private string RecDataOffenTCAudioCl2 = "";
    private WaveFileWriter waveFileL;
    private WaveFileWriter waveFileR;
    private WaveIn newWave = new WaveIn();
    private IWavePlayer waveOut;
    private BufferedWaveProvider waveProvider;
    private IWavePlayer waveOut2;
    private BufferedWaveProvider waveProvider2;
    public bool PlayStarted = false;
    private WaveFileWriter writer;

    private IContainer components;

    [AccessedThroughProperty("Button1")]
    private Button _Button1;

    [AccessedThroughProperty("Button2")]
    private Button _Button2;

    [AccessedThroughProperty("comboWasapiDevices")]
    private ComboBox _comboWasapiDevices;

    [AccessedThroughProperty("txtDev")]
    private TextBox _txtDev;

    [AccessedThroughProperty("Button3")]
    private Button _Button3;

    [AccessedThroughProperty("Button4")]
    private Button _Button4;

    [AccessedThroughProperty("Button5")]
    private Button _Button5;

    [AccessedThroughProperty("Label1")]
    private Label _Label1;

    [AccessedThroughProperty("Label2")]
    private Label _Label2;

    [AccessedThroughProperty("Timer1")]
    private System.Windows.Forms.Timer _Timer1;

    [AccessedThroughProperty("pb0")]
    private PictureBox _pb0;

    [AccessedThroughProperty("pb1")]
    private PictureBox _pb1;

    [AccessedThroughProperty("Label3")]
    private Label _Label3;

    [AccessedThroughProperty("Label4")]
    private Label _Label4;

    [AccessedThroughProperty("LblDev")]
    private Label _LblDev;

    [AccessedThroughProperty("LblDev1")]
    private Label _LblDev1;

    public delegate void delClientConnectedTC1(string IP, int Port);

    public delegate void delClientConnectedTC2(string IP, int Port);

    public delegate void delClientDisConnectedTC1(string Why);

    public delegate void delClientDisConnectedTC2(string Why);

    public delegate void delRecDataTC1(string Data);

    public delegate void delRecDataTC2(string Data);

    public delegate void delWriteWav(byte[] b);

    public Form1()
    {
        Load += new System.EventHandler(Form1_Load);
        // 1600 bytes are 0.2 s of 8 kHz 8-bit mono audio; Form1_Load fills them with 128, the
        // unsigned 8-bit midpoint, which plays as silence.
        Silence = new byte[1600];
        TCAudioCl1 = new TCPClientAHK();
        TCAudioCl2 = new TCPClientAHK();
        InitializeComponent();
    }

    public virtual TCPClientAHK TCAudioCl1
    {
        get
        {
            return _TCAudioCl1;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            // Handlers are unhooked from the old client before the new one is hooked, so swapping
            // clients never leaves two clients feeding the same handlers.
            TCPClientAHK.ReceivedDataEventHandler receivedDataEventHandler = new TCPClientAHK.ReceivedDataEventHandler(RecDataTC1);
            TCPClientAHK.DisconnectedEventHandler disconnectedEventHandler = new TCPClientAHK.DisconnectedEventHandler(ClientDisConnectedTC1);
            TCPClientAHK.ConnectedEventHandler connectedEventHandler = new TCPClientAHK.ConnectedEventHandler(ClientConnectedTC1);
            TCPClientAHK tCAudioCl = _TCAudioCl1;
            if (tCAudioCl != null)
            {
                tCAudioCl.ReceivedData -= receivedDataEventHandler;
                tCAudioCl.Disconnected -= disconnectedEventHandler;
                tCAudioCl.Connected -= connectedEventHandler;
            }
            _TCAudioCl1 = value;
            tCAudioCl = _TCAudioCl1;
            if (tCAudioCl != null)
            {
                tCAudioCl.ReceivedData += receivedDataEventHandler;
                tCAudioCl.Disconnected += disconnectedEventHandler;
                tCAudioCl.Connected += connectedEventHandler;
            }
        }
    }

    public virtual TCPClientAHK TCAudioCl2
    {
        get
        {
            return _TCAudioCl2;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            TCPClientAHK.ReceivedDataEventHandler receivedDataEventHandler = new TCPClientAHK.ReceivedDataEventHandler(RecDataTC2);
            TCPClientAHK.DisconnectedEventHandler disconnectedEventHandler = new TCPClientAHK.DisconnectedEventHandler(ClientDisConnectedTC2);
            TCPClientAHK.ConnectedEventHandler connectedEventHandler = new TCPClientAHK.ConnectedEventHandler(ClientConnectedTC2);
            TCPClientAHK tCAudioCl = _TCAudioCl2;
            if (tCAudioCl != null)
            {
                tCAudioCl.ReceivedData -= receivedDataEventHandler;
                tCAudioCl.Disconnected -= disconnectedEventHandler;
                tCAudioCl.Connected -= connectedEventHandler;
            }
            _TCAudioCl2 = value;
            tCAudioCl = _TCAudioCl2;
            if (tCAudioCl != null)
            {
                tCAudioCl.ReceivedData += receivedDataEventHandler;
                tCAudioCl.Disconnected += disconnectedEventHandler;
                tCAudioCl.Connected += connectedEventHandler;
            }
        }
    }

    private void Button1_Click(object sender, EventArgs e)
    {
        Button1.Enabled = false;
        newWave = new WaveIn();
        newWave.DeviceNumber = 0;
        // The device records 8 kHz 8-bit stereo, and each channel is split into its own mono file
        // with the same rate and depth.
        newWave.WaveFormat = new WaveFormat(8000, 8, 2);
        newWave.DataAvailable += new EventHandler<WaveInEventArgs>(this.waveIn_DataAvailable);
        _ = (NAudio.CoreAudioApi.MMDevice)comboWasapiDevices.SelectedItem;
        _ = WaveIn.GetCapabilities(0).ToString();
        int device = 0;
        int deviceCount = WaveIn.DeviceCount;
        // The combo box lists Core Audio endpoints while recording uses WaveIn indices, so the two
        // are matched by product-name prefix. The last match wins, and with no match device 0 is
        // used.
        for (int i = 0; i < deviceCount; i++)
        {
            if (comboWasapiDevices.SelectedItem.ToString().StartsWith(WaveIn.GetCapabilities(i).ProductName))
            {
                device = i;
            }
        }
        LblDev.Text = "Dev " + device.ToString();
        LblDev1.Text = "Dev " + device.ToString();
        txtDev.Text = "Aufnahme Gerät: " + device.ToString() + "\r\n" + txtDev.Text;
        newWave.DeviceNumber = device;
        waveFileL = new WaveFileWriter("TestL_Dev" + device.ToString() + "_Ch0.wav", new WaveFormat(8000, 8, 1));
        waveFileR = new WaveFileWriter("TestR_Dev" + device.ToString() + "_Ch1.wav", new WaveFormat(8000, 8, 1));
        newWave.StartRecording();
    }

    private void Button2_Click(object sender, EventArgs e)
    {
        // Recording stops before the writers close so no DataAvailable call writes to a closed
        // file; Close also finalises the wave header lengths.
        newWave.StopRecording();
        waveFileL.Close();
        waveFileR.Close();
        newWave.Dispose();
        Button1.Enabled = true;
    }

    private void Form1_Load(object sender, EventArgs e)
    {
        Version version = Environment.OSVersion.Version;
        // All device setup, counter reset and the silence fill run only on Windows 6.0 or later,
        // since the capture list relies on the Core Audio API. On older systems Silence stays all
        // zero.
        if (version.Major >= 6)
        {
            int deviceCount = WaveIn.DeviceCount;
            for (int i = 0; i < deviceCount; i++)
            {
                txtDev.Text += i.ToString() + "=" + WaveIn.GetCapabilities(i).ProductName + " (" + WaveIn.GetCapabilities(i).Channels.ToString() + " Ch)\r\n";
            }
            List<NAudio.CoreAudioApi.MMDevice> dataSource = new NAudio.CoreAudioApi.MMDeviceEnumerator().EnumerateAudioEndPoints(NAudio.CoreAudioApi.DataFlow.Capture, NAudio.CoreAudioApi.DeviceState.Active).ToList();
            comboWasapiDevices.DataSource = dataSource;
            comboWasapiDevices.DisplayMember = "FriendlyName";
            B1 = 0L;
            T1 = 0L;
            B2 = 0L;
            T2 = 0L;
            // Every byte is set to 128, the zero level of unsigned 8-bit PCM.
            for (int j = 0; j < Silence.Length; j++)
            {
                Silence[j] = 128;
            }
        }
    }

    private void waveIn_DataAvailable(object sender, WaveInEventArgs e)
    {
        // Fewer than two bytes cannot hold one left/right pair, so such buffers are skipped and
        // nothing is written or drawn.
        if (e.BytesRecorded >= 2)
        {
            // Half the recorded byte count minus one is the last index per channel; an odd byte
            // count drops the trailing byte because rounding keeps only whole left/right pairs.
            int last = (int)Math.Round(e.BytesRecorded / 2.0 - 1.0);
            byte[] left = new byte[last + 1];
            byte[] right = new byte[last + 1];
            for (int i = 0; i <= last; i++)
            {
                // Even bytes of the interleaved stereo buffer go to channel 0 and odd bytes to
                // channel 1; with 8-bit samples each byte is one sample, so an 800-byte buffer
                // yields 400 bytes per channel.
                left[i] = e.Buffer[i * 2];
                right[i] = e.Buffer[i * 2 + 1];
            }
            waveFileL.Write(left, 0, left.Length);
            waveFileR.Write(right, 0, right.Length);
            ArrayToPb0(ref left);
            ArrayToPb1(ref right);
        }
    }

    public void WriteWav(byte[] b)
    {
        if (InvokeRequired)
        {
            Invoke(new delWriteWav(WriteWav), new object[] { b });
        }
    }

    private void Button3_Click(object sender, EventArgs e)
    {
        PlayStarted = !PlayStarted;
        if (PlayStarted)
        {
            waveOut = new WaveOut();
            waveProvider = new BufferedWaveProvider(new WaveFormat(8000, 8, 1));
            // 160000 bytes are 20 s at 8000 bytes per second; DiscardOnBufferOverflow makes
            // overflow drop samples instead of throwing.
            waveProvider.BufferLength = 160000;
            waveOut.Init(waveProvider);
            // Three silence blocks (0.6 s) are queued before Play so output starts with a cushion
            // rather than an instant underrun.
            waveProvider.AddSamples(Silence, 0, Silence.Length);
            waveProvider.AddSamples(Silence, 0, Silence.Length);
            waveProvider.AddSamples(Silence, 0, Silence.Length);
            waveProvider.DiscardOnBufferOverflow = true;
            waveOut.Play();
            waveOut2 = new WaveOut();
            // The second provider keeps NAudio's default buffer length and overflow setting.
            waveProvider2 = new BufferedWaveProvider(new WaveFormat(8000, 8, 1));
            waveOut2.Init(waveProvider2);
            waveProvider2.AddSamples(Silence, 0, Silence.Length);
            waveProvider2.AddSamples(Silence, 0, Silence.Length);
            waveProvider2.AddSamples(Silence, 0, Silence.Length);
            waveOut2.Play();
            // The timer tops both outputs up with silence while no stream data arrives.
            Timer1.Start();
        }
        else
        {
            // On toggle-off the players are stopped but not disposed; the next toggle-on creates
            // new ones.
            Timer1.Stop();
            waveOut.Stop();
            waveOut2.Stop();
        }
    }

    public static byte[] Compress(byte[] bytes)
    {
        MemoryStream memoryStream = new MemoryStream();
        // leaveOpen keeps the MemoryStream usable after Close, which must come before ToArray so
        // the final deflate block is flushed.
        DeflateStream deflateStream = new DeflateStream(memoryStream, CompressionMode.Compress, leaveOpen: true);
        deflateStream.Write(bytes, 0, bytes.Length);
        deflateStream.Close();
        return memoryStream.ToArray();
    }

    public static byte[] Decompress(byte[] bytes)
    {
        MemoryStream memoryStream = new MemoryStream();
        DeflateStream deflateStream = new DeflateStream(new MemoryStream(bytes), CompressionMode.Decompress, leaveOpen: true);
        // Output is read in 2048-byte chunks until Read returns 0, so any decompressed size is
        // collected.
        byte[] buffer = new byte[2048];
        while (true)
        {
            int read = deflateStream.Read(buffer, 0, buffer.Length);
            if (read <= 0)
            {
                break;
            }
            memoryStream.Write(buffer, 0, read);
        }
        deflateStream.Close();
        return memoryStream.ToArray();
    }

    public byte[] CompressGZ(byte[] bytes)
    {
        MemoryStream memoryStream = new MemoryStream();
        // Same pattern as Compress but with a GZip header and trailer around the deflate data.
        GZipStream gZipStream = new GZipStream(memoryStream, CompressionMode.Compress, leaveOpen: true);
        gZipStream.Write(bytes, 0, bytes.Length);
        gZipStream.Close();
        return memoryStream.ToArray();
    }

    public byte[] DecompressGZ(byte[] bytes)
    {
        MemoryStream memoryStream = new MemoryStream();
        GZipStream gZipStream = new GZipStream(new MemoryStream(bytes), CompressionMode.Decompress, leaveOpen: true);
        byte[] buffer = new byte[2048];
        while (true)
        {
            int read = gZipStream.Read(buffer, 0, buffer.Length);
            if (read <= 0)
            {
                break;
            }
            memoryStream.Write(buffer, 0, read);
        }
        gZipStream.Close();
        return memoryStream.ToArray();
    }

    public void ArrayToPb0(ref byte[] by)
    {
        // A fresh bitmap is made on every call and replaces the previous image; the earlier bitmap
        // is not disposed here.
        Bitmap image = new Bitmap(pb0.Width, pb0.Height);
        using (Graphics graphics = Graphics.FromImage(image))
        {
            Pen pen = new Pen(Color.Blue, 1f);
            graphics.Clear(Color.LightGray);
            for (int i = 0; i < by.Length / 2; i++)
            {
                // Only every second sample is drawn, so a 400-sample channel buffer spans 200
                // pixel columns. Unsigned 8-bit audio centres on 128, and dividing the offset
                // by 3 keeps the line within roughly 42±43 pixels.
                graphics.DrawLine(pen, i, 42 - (by[i * 2] - 128) / 3, i, 43 + (by[i * 2] - 128) / 3);
            }
        }
        pb0.Image = image;
    }

    public void ArrayToPb1(ref byte[] by)
    {
        Bitmap image = new Bitmap(pb1.Width, pb1.Height);
        using (Graphics graphics = Graphics.FromImage(image))
        {
            Pen pen = new Pen(Color.Green, 1f);
            graphics.Clear(Color.LightGray);
            for (int i = 0; i < by.Length / 2; i++)
            {
                graphics.DrawLine(pen, i, 42 - (by[i * 2] - 128) / 3, i, 43 + (by[i * 2] - 128) / 3);
            }
        }
        pb1.Image = image;
    }

    private void RecDataTC1(string Data)
    {
        // Receive events come from a background thread; the call is marshalled to the UI thread
        // before any label, provider or buffer field is touched.
        if (InvokeRequired)
        {
            Invoke(new delRecDataTC1(RecDataTC1), new object[] { Data });
            return;
        }
        // Bytes left over from the previous call are prepended so that a frame split across two
        // receive events can be parsed whole.
        Data = RecDataOffenTCAudioCl1 + Data;
        RecDataOffenTCAudioCl1 = "";
        // The first reply after the upgrade request carries this header; it only flips the client
        // into frame mode, and any bytes in the same chunk are not parsed as frames.
        if (Data.Contains("Sec-WebSocket-Accept:"))
        {
            TCAudioCl1.WebSocketStarted = true;
            return;
        }
        // Data arriving before the handshake reply is discarded, not buffered.
        if (!TCAudioCl1.WebSocketStarted)
        {
            return;
        }
        int lastLen = Data.Length;
        WSSMsgClass wSSMsgClass;
        do
        {
            // Each pass parses one frame from the front of the buffer; Type -1 leaves the buffer
            // untouched, so the loop ends once PacketLen is no longer below the current length.
            wSSMsgClass = new WSSMsgClass(Data);
            lastLen = Data.Length;
            if (wSSMsgClass.Type != -1)
            {
                if (wSSMsgClass.Type == 2)
                {
                    // The frame is cut off before decoding, so a failing Decompress throws with
                    // the buffer already advanced.
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                    byte[] samples = Decompress(wSSMsgClass.Data);
                    B1 += samples.Length;
                    T1 += wSSMsgClass.Data.Length;
                    // The label shows compressed bytes as a percentage of decompressed bytes, e.g.
                    // 400 received for 1600 decoded gives 25.000. With B1 still zero the division
                    // yields infinity or NaN instead of throwing.
                    Label1.Text = Strings.Format((double)T1 / B1 * 100.0, "00.000");
                    if (PlayStarted)
                    {
                        // An empty buffer means playback has run dry, so one block of silence is
                        // queued first to give the next packets headroom against another underrun.
                        if (waveProvider.BufferedBytes == 0)
                        {
                            waveProvider.AddSamples(Silence, 0, Silence.Length);
                        }
                        // Packets are dropped rather than queued once more than 4100 bytes (about
                        // half a second at 8000 bytes per second) are waiting, which caps latency.
                        if (waveProvider.BufferedBytes < 4100)
                        {
                            waveProvider.AddSamples(samples, 0, samples.Length);
                        }
                    }
                }
                if (wSSMsgClass.Type == 1)
                {
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                }
                if (wSSMsgClass.Type == 0 || wSSMsgClass.Type > 2)
                {
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                }
            }
            // DoEvents lets the UI repaint during long bursts, but can re-enter this handler
            // through a queued Invoke while Data is still being parsed.
            My.MyProject.Application.DoEvents();
        }
        while (wSSMsgClass.PacketLen < lastLen);
        // Whatever is left after the loop is kept as the start of the next chunk.
        RecDataOffenTCAudioCl1 = Data;
        // A remainder over 3200 characters is treated as unrecoverable and thrown away, so parsing
        // restarts at the next chunk instead of growing forever.
        if (RecDataOffenTCAudioCl1.Length > 3200)
        {
            RecDataOffenTCAudioCl1 = "";
        }
    }

    private void ClientDisConnectedTC1(string Why)
    {
        if (InvokeRequired)
        {
            Invoke(new delClientDisConnectedTC1(ClientDisConnectedTC1), new object[] { Why });
            return;
        }
        try
        {
            txtDev.Text = "Getrennt!\r\n" + txtDev.Text;
        }
        catch (Exception)
        {
        }
    }

    private void ClientConnectedTC1(string IP, int Port)
    {
        if (InvokeRequired)
        {
            Invoke(new delClientConnectedTC1(ClientConnectedTC1), new object[] { IP, Port });
            return;
        }
        try
        {
            string resource = "/stream.low.1?dev=1";
            // Once the TCP connection is up, a WebSocket upgrade request for stream 1 is sent; its
            // User-Agent carries the application's major, minor and build version.
            string request = "GET " + resource + " HTTP/1.1\r\nUser-Agent: TETRAcontrol Test v" + My.MyProject.Application.Info.Version.Major.ToString() + "." + My.MyProject.Application.Info.Version.Minor.ToString() + "." + My.MyProject.Application.Info.Version.Build.ToString() + "\r\n";
            request += "Cookie: UserKey=<USER_KEY>\r\n";
            // Version 13 and a fixed key form the upgrade headers; the reply is only checked for
            // Sec-WebSocket-Accept, not validated against the key.
            request += "Sec-WebSocket-Version: 13\r\nSec-WebSocket-Key: 9NjxsMu8zUgv+vz8QjJXaQ==\r\nConnection: keep-alive, Upgrade\r\nUpgrade: websocket\r\n\r\n";
            if (TCAudioCl1.IsConnected)
            {
                TCAudioCl1.SendData(request);
            }
            My.MyProject.Application.DoEvents();
        }
        catch (Exception)
        {
        }
    }

    private void RecDataTC2(string Data)
    {
        if (InvokeRequired)
        {
            Invoke(new delRecDataTC2(RecDataTC2), new object[] { Data });
            return;
        }
        // Mirrors RecDataTC1 for the second stream, with its own remainder buffer, counters, label
        // and provider.
        Data = RecDataOffenTCAudioCl2 + Data;
        RecDataOffenTCAudioCl2 = "";
        if (Data.Contains("Sec-WebSocket-Accept:"))
        {
            TCAudioCl2.WebSocketStarted = true;
            return;
        }
        if (!TCAudioCl2.WebSocketStarted)
        {
            return;
        }
        int lastLen = Data.Length;
        WSSMsgClass wSSMsgClass;
        do
        {
            wSSMsgClass = new WSSMsgClass(Data);
            lastLen = Data.Length;
            if (wSSMsgClass.Type != -1)
            {
                if (wSSMsgClass.Type == 2)
                {
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                    byte[] samples = Decompress(wSSMsgClass.Data);
                    B2 += samples.Length;
                    T2 += wSSMsgClass.Data.Length;
                    Label2.Text = Strings.Format((double)T2 / B2 * 100.0, "00.000");
                    if (PlayStarted)
                    {
                        if (waveProvider2.BufferedBytes == 0)
                        {
                            waveProvider2.AddSamples(Silence, 0, Silence.Length);
                        }
                        // Same 4100-byte latency cap as channel 1.
                        if (waveProvider2.BufferedBytes < 4100)
                        {
                            waveProvider2.AddSamples(samples, 0, samples.Length);
                        }
                    }
                }
                if (wSSMsgClass.Type == 1)
                {
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                }
                if (wSSMsgClass.Type == 0 || wSSMsgClass.Type > 2)
                {
                    Data = Data.Substring((int)wSSMsgClass.PacketLen);
                }
            }
            My.MyProject.Application.DoEvents();
        }
        while (wSSMsgClass.PacketLen < lastLen);
        RecDataOffenTCAudioCl2 = Data;
        // Same 3200-character cap on the leftover buffer as channel 1.
        if (RecDataOffenTCAudioCl2.Length > 3200)
        {
            RecDataOffenTCAudioCl2 = "";
        }
    }

    private void ClientDisConnectedTC2(string Why)
    {
        if (InvokeRequired)
        {
            Invoke(new delClientDisConnectedTC2(ClientDisConnectedTC2), new object[] { Why });
            return;
        }
        try
        {
            txtDev.Text = "Getrennt2!\r\n" + txtDev.Text;
        }
        catch (Exception)
        {
        }
    }

    private void ClientConnectedTC2(string IP, int Port)
    {
        if (InvokeRequired)
        {
            Invoke(new delClientConnectedTC2(ClientConnectedTC2), new object[] { IP, Port });
            return;
        }
        try
        {
            // Same handshake as channel 1, but it asks for stream 2.
            string resource = "/stream.low.2?dev=2";
            string request = "GET " + resource + " HTTP/1.1\r\nUser-Agent: TETRAcontrol Test v" + My.MyProject.Application.Info.Version.Major.ToString() + "." + My.MyProject.Application.Info.Version.Minor.ToString() + "." + My.MyProject.Application.Info.Version.Build.ToString() + "\r\n";
            request += "Cookie: UserKey=<USER_KEY>\r\n";
            request += "Sec-WebSocket-Version: 13\r\nSec-WebSocket-Key: 9NjxsMu8zUgv+vz8QjJXaQ==\r\nConnection: keep-alive, Upgrade\r\nUpgrade: websocket\r\n\r\n";
            if (TCAudioCl2.IsConnected)
            {
                TCAudioCl2.SendData(request);
            }
            My.MyProject.Application.DoEvents();
        }
        catch (Exception)
        {
        }
    }

    private void Button4_Click(object sender, EventArgs e)
    {
        TCAudioCl1.Connect("stream.example", 3030);
        TCAudioCl2.Connect("stream.example", 3030);
    }

    private void Button5_Click(object sender, EventArgs e)
    {
        // Clears both compression-ratio totals; until new data arrives, the next ratio computed
        // divides by zero.
        B1 = 0L;
        T1 = 0L;
        B2 = 0L;
        T2 = 0L;
    }

    private void Timer1_Tick(object sender, EventArgs e)
    {
        // Below 1000 buffered bytes (1/8 s) another 1200 bytes (0.15 s) of silence are added so
        // the device never runs dry between packets.
        if (waveProvider.BufferedBytes < 1000)
        {
            waveProvider.AddSamples(Silence, 0, 1200);
        }
        if (waveProvider2.BufferedBytes < 1000)
        {
            waveProvider2.AddSamples(Silence, 0, 1200);
        }
    }

    [DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        try
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
        }
        finally
        {
            base.Dispose(disposing);
        }
    }

    // Designer generated code
    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        components = new Container();
        ComponentResourceManager resources = new ComponentResourceManager(typeof(Form1));
        Button1 = new Button();
        Button2 = new Button();
        comboWasapiDevices = new ComboBox();
        txtDev = new TextBox();
        Button3 = new Button();
        Button4 = new Button();
        Button5 = new Button();
        Label1 = new Label();
        Label2 = new Label();
        Timer1 = new System.Windows.Forms.Timer(components);
        pb0 = new PictureBox();
        pb1 = new PictureBox();
        Label3 = new Label();
        Label4 = new Label();
        LblDev = new Label();
        LblDev1 = new Label();
        ((ISupportInitialize)pb0).BeginInit();
        ((ISupportInitialize)pb1).BeginInit();
        SuspendLayout();
        //
        // Button1
        //
        Button1.Location = new Point(3, 5);
        Button1.Margin = new Padding(4, 5, 4, 5);
        Button1.Name = "Button1";
        Button1.Size = new Size(250, 62);
        Button1.TabIndex = 0;
        Button1.Text = "Aufnahme";
        Button1.UseVisualStyleBackColor = true;
        //
        // Button2
        //
        Button2.Location = new Point(3, 78);
        Button2.Margin = new Padding(4, 5, 4, 5);
        Button2.Name = "Button2";
        Button2.Size = new Size(250, 62);
        Button2.TabIndex = 1;
        Button2.Text = "Stop";
        Button2.UseVisualStyleBackColor = true;
        //
        // comboWasapiDevices
        //
        comboWasapiDevices.DropDownStyle = ComboBoxStyle.DropDownList;
        comboWasapiDevices.FormattingEnabled = true;
        comboWasapiDevices.Location = new Point(10, 152);
        comboWasapiDevices.Margin = new Padding(4, 5, 4, 5);
        comboWasapiDevices.Name = "comboWasapiDevices";
        comboWasapiDevices.Size = new Size(530, 28);
        comboWasapiDevices.TabIndex = 13;
        //
        // txtDev
        //
        txtDev.Location = new Point(262, 2);
        txtDev.Margin = new Padding(4, 5, 4, 5);
        txtDev.Multiline = true;
        txtDev.Name = "txtDev";
        txtDev.ScrollBars = ScrollBars.Both;
        txtDev.Size = new Size(493, 144);
        txtDev.TabIndex = 14;
        //
        // Button3
        //
        Button3.Location = new Point(789, 11);
        Button3.Margin = new Padding(4, 5, 4, 5);
        Button3.Name = "Button3";
        Button3.Size = new Size(112, 40);
        Button3.TabIndex = 15;
        Button3.Text = "WaveOut";
        Button3.UseVisualStyleBackColor = true;
        //
        // Button4
        //
        Button4.Location = new Point(789, 60);
        Button4.Margin = new Padding(4, 5, 4, 5);
        Button4.Name = "Button4";
        Button4.Size = new Size(112, 35);
        Button4.TabIndex = 16;
        Button4.Text = "TC";
        Button4.UseVisualStyleBackColor = true;
        //
        // Button5
        //
        Button5.Location = new Point(789, 105);
        Button5.Margin = new Padding(4, 5, 4, 5);
        Button5.Name = "Button5";
        Button5.Size = new Size(66, 38);
        Button5.TabIndex = 17;
        Button5.Text = "Reset ";
        Button5.UseVisualStyleBackColor = true;
        //
        // Label1
        //
        Label1.AutoSize = true;
        Label1.Location = new Point(866, 111);
        Label1.Margin = new Padding(4, 0, 4, 0);
        Label1.Name = "Label1";
        Label1.Size = new Size(45, 20);
        Label1.TabIndex = 18;
        Label1.Text = "____";
        //
        // Label2
        //
        Label2.AutoSize = true;
        Label2.Location = new Point(866, 151);
        Label2.Margin = new Padding(4, 0, 4, 0);
        Label2.Name = "Label2";
        Label2.Size = new Size(45, 20);
        Label2.TabIndex = 19;
        Label2.Text = "____";
        //
        // pb0
        //
        pb0.Location = new Point(159, 194);
        pb0.Margin = new Padding(4, 5, 4, 5);
        pb0.Name = "pb0";
        pb0.Size = new Size(600, 132);
        pb0.TabIndex = 20;
        pb0.TabStop = false;
        //
        // pb1
        //
        pb1.Location = new Point(159, 335);
        pb1.Margin = new Padding(4, 5, 4, 5);
        pb1.Name = "pb1";
        pb1.Size = new Size(600, 132);
        pb1.TabIndex = 21;
        pb1.TabStop = false;
        //
        // Label3
        //
        Label3.AutoSize = true;
        Label3.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        Label3.Location = new Point(18, 252);
        Label3.Margin = new Padding(4, 0, 4, 0);
        Label3.Name = "Label3";
        Label3.Size = new Size(97, 40);
        Label3.TabIndex = 22;
        Label3.Text = "Ch 0";
        //
        // Label4
        //
        Label4.AutoSize = true;
        Label4.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        Label4.Location = new Point(18, 398);
        Label4.Margin = new Padding(4, 0, 4, 0);
        Label4.Name = "Label4";
        Label4.Size = new Size(97, 40);
        Label4.TabIndex = 23;
        Label4.Text = "Ch 1";
        //
        // LblDev
        //
        LblDev.AutoSize = true;
        LblDev.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        LblDev.Location = new Point(18, 208);
        LblDev.Margin = new Padding(4, 0, 4, 0);
        LblDev.Name = "LblDev";
        LblDev.Size = new Size(116, 40);
        LblDev.TabIndex = 24;
        LblDev.Text = "Dev _";
        //
        // LblDev1
        //
        LblDev1.AutoSize = true;
        LblDev1.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        LblDev1.Location = new Point(18, 354);
        LblDev1.Margin = new Padding(4, 0, 4, 0);
        LblDev1.Name = "LblDev1";
        LblDev1.Size = new Size(116, 40);
        LblDev1.TabIndex = 25;
        LblDev1.Text = "Dev _";
        //
        // Form1
        //
        AutoScaleDimensions = new SizeF(9f, 20f);
        AutoScaleMode = AutoScaleMode.Font;
        ClientSize = new Size(920, 483);
        Controls.Add(LblDev1);
        Controls.Add(LblDev);
        Controls.Add(Label4);
        Controls.Add(Label3);
        Controls.Add(pb1);
        Controls.Add(pb0);
        Controls.Add(Label2);
        Controls.Add(Label1);
        Controls.Add(Button5);
        Controls.Add(Button4);
        Controls.Add(Button3);
        Controls.Add(txtDev);
        Controls.Add(comboWasapiDevices);
        Controls.Add(Button2);
        Controls.Add(Button1);
        FormBorderStyle = FormBorderStyle.Fixed3D;
        Icon = (Icon)resources.GetObject("$this.Icon");
        Margin = new Padding(4, 5, 4, 5);
        Name = "Form1";
        Text = "TC Audio Test";
        ((ISupportInitialize)pb0).EndInit();
        ((ISupportInitialize)pb1).EndInit();
        ResumeLayout(false);
        PerformLayout();
    }

    internal virtual Button Button1
    {
        get
        {
            return _Button1;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Button1_Click);
            Button button = _Button1;
            if (button != null)
            {
                button.Click -= value2;
            }
            _Button1 = value;
            button = _Button1;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    internal virtual Button Button2
    {
        get
        {
            return _Button2;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Button2_Click);
            Button button = _Button2;
            if (button != null)
            {
                button.Click -= value2;
            }
            _Button2 = value;
            button = _Button2;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    private ComboBox comboWasapiDevices
    {
        get
        {
            return _comboWasapiDevices;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _comboWasapiDevices = value;
        }
    }

    internal virtual TextBox txtDev
    {
        get
        {
            return _txtDev;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _txtDev = value;
        }
    }

    internal virtual Button Button3
    {
        get
        {
            return _Button3;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Button3_Click);
            Button button = _Button3;
            if (button != null)
            {
                button.Click -= value2;
            }
            _Button3 = value;
            button = _Button3;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    internal virtual Button Button4
    {
        get
        {
            return _Button4;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Button4_Click);
            Button button = _Button4;
            if (button != null)
            {
                button.Click -= value2;
            }
            _Button4 = value;
            button = _Button4;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    internal virtual Button Button5
    {
        get
        {
            return _Button5;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Button5_Click);
            Button button = _Button5;
            if (button != null)
            {
                button.Click -= value2;
            }
            _Button5 = value;
            button = _Button5;
            if (button != null)
            {
                button.Click += value2;
            }
        }
    }

    internal virtual Label Label1
    {
        get
        {
            return _Label1;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label1 = value;
        }
    }

    internal virtual Label Label2
    {
        get
        {
            return _Label2;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label2 = value;
        }
    }

    internal virtual System.Windows.Forms.Timer Timer1
    {
        get
        {
            return _Timer1;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            EventHandler value2 = new EventHandler(this.Timer1_Tick);
            System.Windows.Forms.Timer timer = _Timer1;
            if (timer != null)
            {
                timer.Tick -= value2;
            }
            _Timer1 = value;
            timer = _Timer1;
            if (timer != null)
            {
                timer.Tick += value2;
            }
        }
    }

    internal virtual PictureBox pb0
    {
        get
        {
            return _pb0;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _pb0 = value;
        }
    }

    internal virtual PictureBox pb1
    {
        get
        {
            return _pb1;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _pb1 = value;
        }
    }

    internal virtual Label Label3
    {
        get
        {
            return _Label3;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label3 = value;
        }
    }

    internal virtual Label Label4
    {
        get
        {
            return _Label4;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _Label4 = value;
        }
    }

    internal virtual Label LblDev
    {
        get
        {
            return _LblDev;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _LblDev = value;
        }
    }

    internal virtual Label LblDev1
    {
        get
        {
            return _LblDev1;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            _LblDev1 = value;
        }
    }
}
