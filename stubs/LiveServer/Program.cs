// Stand-in for the live server that both programs connect to, which cannot be had here. It serves,
// on 127.0.0.1 (plain or TLS), the WebSocket feeds the programs ask for:
//   /live.json      every line read from standard input as one text frame;
//                   a ping every few seconds; pings and pongs from the client are printed.
//   /stream.low.N   the WAV file given with --streamN (8 kHz, 8-bit, mono PCM), in blocks of
//                   800 bytes (0.1 s), each one binary frame of raw Deflate, paced in real time:
//                   each block is sent once its 0.1 s has passed, as a live source would.
// A standard-input line "close" closes every client's connection; "ping" pings at once.
// Usage: LiveServer PORT [--tls [--cert FILE.pem]] [--stream1 A.wav] [--stream2 B.wav]
//                        [--ping SECONDS between pings, 0 for none; 5 if not given]
using System.IO.Compression;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;

var options = new Dictionary<string, string>();
for (int i = 1; i < args.Length; i++)
    options[args[i]] = i + 1 < args.Length && !args[i + 1].StartsWith("--") ? args[++i] : "";
int port = int.Parse(args[0]);

X509Certificate2 certificate = null;
if (options.ContainsKey("--tls"))
{
    using var key = RSA.Create(2048);
    var request = new CertificateRequest("CN=localhost", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
    var names = new SubjectAlternativeNameBuilder();
    names.AddDnsName("localhost");
    names.AddIpAddress(IPAddress.Loopback);
    request.CertificateExtensions.Add(names.Build());
    using var made = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1));
    certificate = X509CertificateLoader.LoadPkcs12(made.Export(X509ContentType.Pfx), null);
    string certFile = options.GetValueOrDefault("--cert", "") is { Length: > 0 } f ? f : "liveserver.pem";
    File.WriteAllText(certFile, made.ExportCertificatePem() + "\n");
    Console.WriteLine("certificate " + Path.GetFullPath(certFile));
}

var clients = new List<Client>();
var listener = new TcpListener(IPAddress.Loopback, port);
listener.Start();
Console.WriteLine((certificate != null ? "TLS" : "plain") + " on 127.0.0.1:" + port);

int pingSeconds = int.Parse(options.GetValueOrDefault("--ping", "5"));
_ = Task.Run(async () =>
{
    while (pingSeconds > 0)
    {
        await Task.Delay(pingSeconds * 1000);
        Ping();
    }
});
_ = Task.Run(() =>
{
    string line;
    while ((line = Console.ReadLine()) != null)
    {
        if (line.Trim() == "close")
        {
            lock (clients) { foreach (var c in clients) c.Close(); clients.Clear(); }
            Console.WriteLine("closed");
        }
        else if (line.Trim() == "ping")
        {
            Ping();
        }
        else if (line.Trim() != "")
        {
            foreach (var c in Live()) c.Send(0x1, Encoding.UTF8.GetBytes(line));
        }
    }
});

while (true)
{
    var tcp = await listener.AcceptTcpClientAsync();
    _ = Task.Run(() => Serve(tcp));
}

void Ping()
{
    foreach (var c in Live()) c.Send(0x9, Encoding.UTF8.GetBytes("LiveServer"));
}

List<Client> Live()
{
    lock (clients) return clients.Where(c => c.Path.StartsWith("/live.json")).ToList();
}

async Task Serve(TcpClient tcp)
{
    var client = new Client { Tcp = tcp };
    try
    {
        Stream stream = tcp.GetStream();
        if (certificate != null)
        {
            var ssl = new SslStream(stream);
            await ssl.AuthenticateAsServerAsync(certificate);
            stream = ssl;
        }
        client.Stream = stream;
        var head = new StringBuilder();
        while (!head.ToString().Contains("\r\n\r\n"))
        {
            int b = stream.ReadByte();
            if (b < 0) return;
            head.Append((char)b);
        }
        var lines = head.ToString().Split("\r\n");
        Console.WriteLine(lines[0]);
        string Header(string name) => lines.FirstOrDefault(l => l.StartsWith(name + ":", StringComparison.OrdinalIgnoreCase))?.Substring(name.Length + 1).Trim();
        Console.WriteLine("Cookie: " + (Header("Cookie") ?? "(none)"));
        client.Path = lines[0].Split(' ')[1];
        string accept = Convert.ToBase64String(SHA1.HashData(Encoding.ASCII.GetBytes(Header("Sec-WebSocket-Key") + "258EAFA5-E914-47DA-95CA-C5AB0DC85B11")));
        var answer = Encoding.ASCII.GetBytes("HTTP/1.1 101 Switching Protocols\r\nUpgrade: websocket\r\nConnection: Upgrade\r\nSec-WebSocket-Accept: " + accept + "\r\n\r\n");
        lock (client) stream.Write(answer);
        lock (clients) clients.Add(client);

        if (client.Path.StartsWith("/stream.low.") && options.TryGetValue("--stream" + client.Path.Substring(12, 1), out var wav))
            _ = Task.Run(() => SendWave(client, wav));

        while (true)
        {
            var (opcode, payload) = ReadFrame(stream);
            if (opcode < 0 || opcode == 0x8) break;
            string text = Encoding.UTF8.GetString(payload);
            if (opcode == 0x9) { Console.WriteLine("ping " + text); client.Send(0xA, payload); }
            if (opcode == 0xA) Console.WriteLine("pong " + text);
        }
    }
    catch (Exception e)
    {
        Console.WriteLine("error " + e.Message);
    }
    lock (clients) clients.Remove(client);
    client.Close();
    Console.WriteLine("disconnected " + client.Path);
}

// Sends the samples after the WAV header, 800 bytes (0.1 s) a frame, each deflated, at the end of its 0.1 s.
async Task SendWave(Client client, string file)
{
    byte[] wave = File.ReadAllBytes(file);
    int data = 12;
    while (Encoding.ASCII.GetString(wave, data, 4) != "data") data += 8 + BitConverter.ToInt32(wave, data + 4);
    int end = Math.Min(wave.Length, data + 8 + BitConverter.ToInt32(wave, data + 4));
    var clock = System.Diagnostics.Stopwatch.StartNew();
    for (int at = data + 8, n = 0; at < end && client.Tcp.Connected; at += 800, n++)
    {
        int wait = (n + 1) * 100 - (int)clock.ElapsedMilliseconds;
        if (wait > 0) await Task.Delay(wait);
        var packed = new MemoryStream();
        using (var deflate = new DeflateStream(packed, CompressionMode.Compress, true))
            deflate.Write(wave, at, Math.Min(800, end - at));
        client.Send(0x2, packed.ToArray());
    }
}

// One frame from the client; masked or not (TETRAinfo's own ping and pong are not masked).
static (int, byte[]) ReadFrame(Stream s)
{
    byte[] Read(int n)
    {
        var b = new byte[n];
        for (int got = 0, r; got < n; got += r)
            if ((r = s.Read(b, got, n - got)) <= 0) throw new EndOfStreamException();
        return b;
    }
    try
    {
        var h = Read(2);
        long len = h[1] & 0x7F;
        if (len == 126) { var l = Read(2); len = l[0] << 8 | l[1]; }
        else if (len == 127) { var l = Read(8); len = 0; foreach (var x in l) len = len << 8 | x; }
        var mask = (h[1] & 0x80) != 0 ? Read(4) : null;
        var payload = Read((int)len);
        if (mask != null) for (int i = 0; i < payload.Length; i++) payload[i] ^= mask[i % 4];
        return (h[0] & 0x0F, payload);
    }
    catch (EndOfStreamException)
    {
        return (-1, null);
    }
}

class Client
{
    public TcpClient Tcp;
    public Stream Stream;
    public string Path = "";

    // Server frames are sent whole and unmasked.
    public void Send(int opcode, byte[] payload)
    {
        var frame = new List<byte> { (byte)(0x80 | opcode) };
        if (payload.Length < 126) frame.Add((byte)payload.Length);
        else if (payload.Length < 65536) frame.AddRange(new byte[] { 126, (byte)(payload.Length >> 8), (byte)payload.Length });
        else { frame.Add(127); for (int i = 7; i >= 0; i--) frame.Add((byte)((long)payload.Length >> (8 * i))); }
        frame.AddRange(payload);
        try { lock (this) Stream.Write(frame.ToArray()); } catch (Exception) { Close(); }
    }

    public void Close()
    {
        try { Tcp.Close(); } catch (Exception) { }
    }
}
