// Writes the .resx files the forms' designers read, with blank placeholder images:
//   python3 tools/resx-spec.py > /tmp/spec.txt; mcs tools/make-resx.cs -r:System.Windows.Forms -r:System.Drawing -out:/tmp/make-resx.exe; mono /tmp/make-resx.exe /tmp/spec.txt src
using System; using System.Collections.Generic; using System.Drawing; using System.IO;
using System.Linq; using System.Resources; using System.Runtime.Serialization; using System.Windows.Forms;

// Serializes as an ImageListStreamer holding the "Data" an image list writes: "MSFt", then
// (count, byte) run pairs of the IL header, a bitmap of the images four to a row, and its mask.
[Serializable] class BlankImageStream : ISerializable {
    readonly int count, size;
    public BlankImageStream(int count, int size) { this.count = count; this.size = size; }
    public void GetObjectData(SerializationInfo info, StreamingContext context) {
        // Recording the type as ImageListStreamer means the resx holds that class with a "Data"
        // entry, so the designer rebuilds a real image list stream and never needs
        // BlankImageStream.
        info.SetType(typeof(ImageListStreamer));
        info.AddValue("Data", Data());
    }
    byte[] Data() {
        // Images are laid four to a row. For example, count 5 gives (5+3)/4 = 2 rows, and count 0
        // still gives 1 row so the bitmaps are never zero pixels high.
        int rows = Math.Max(1, (count + 3) / 4);
        var ms = new MemoryStream(); var bw = new BinaryWriter(ms);
        bw.Write(new byte[] { (byte)'M', (byte)'S', (byte)'F', (byte)'t', (byte)'I', (byte)'L', 3, 0 });
        bw.Write((ushort)count); bw.Write((ushort)count); bw.Write((ushort)4);
        bw.Write((ushort)size); bw.Write((ushort)size); bw.Write(0xFFFFFFFF); bw.Write((ushort)0x1009);
        for (int i = 0; i < 4; i++) bw.Write((short)-1);
        using (var main = new Bitmap(size * 4, size * rows)) {
            using (var g = Graphics.FromImage(main)) g.Clear(Color.White);
            main.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
        }
        using (var mask = new Bitmap(size * 4, size * rows, System.Drawing.Imaging.PixelFormat.Format1bppIndexed))
            mask.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
        var raw = ms.ToArray(); var outp = new MemoryStream();
        // The four "MSFt" bytes are copied as they are, and everything after them is run-length
        // coded.
        outp.Write(raw, 0, 4);
        for (int i = 4; i < raw.Length;) {
            // Runs stop at 255 so the length fits in one byte. For example, 00 00 00 FF becomes
            // (3, 00), (1, FF).
            int n = 1; while (i + n < raw.Length && raw[i + n] == raw[i] && n < 255) n++;
            outp.WriteByte((byte)n); outp.WriteByte(raw[i]); i += n;
        }
        return outp.ToArray();
    }
}

static class MakeResx {
    /// <summary>
    /// Gives a size×size bitmap cleared to fully transparent pixels; every spec entry that is
    /// neither an Icon nor an ImageListStreamer is stored as one of these.
    /// </summary>
    static Bitmap Blank(int size) {
        var bmp = new Bitmap(size, size);
        using (var g = Graphics.FromImage(bmp)) g.Clear(Color.Transparent);
        return bmp;
    }
    // A 16x16 32-bit icon: ICONDIR, one entry, BITMAPINFOHEADER, transparent pixels, AND mask.
    static Icon BlankIcon() {
        var ms = new MemoryStream(); var w = new BinaryWriter(ms);
        // The XOR part holds 16×16 pixels at 4 bytes each, so 1024 bytes. The AND mask holds 16
        // rows of 1-bit pixels padded to 4 bytes, so 64 bytes. The image is 40 + 1024 + 64 = 1128
        // bytes in all.
        int xor = 16 * 16 * 4, and = 16 * 4, size = 40 + xor + and;
        w.Write((short)0); w.Write((short)1); w.Write((short)1);
        w.Write((byte)16); w.Write((byte)16); w.Write((byte)0); w.Write((byte)0);
        // The image starts at offset 22, right after the 6-byte ICONDIR and its single 16-byte
        // entry.
        w.Write((short)1); w.Write((short)32); w.Write(size); w.Write(22);
        w.Write(40); w.Write(16); w.Write(32); w.Write((short)1); w.Write((short)32);
        w.Write(0); w.Write(xor + and); w.Write(0); w.Write(0); w.Write(0); w.Write(0);
        w.Write(new byte[xor]); w.Write(Enumerable.Repeat((byte)0xFF, and).ToArray());
        // The stream is rewound so that Icon reads from the ICONDIR rather than from the end of
        // what was written.
        ms.Position = 0; return new Icon(ms);
    }
    static void Main(string[] args) {
        var byFile = new Dictionary<string, List<string[]>>();
        // Each non-blank spec line reads file|name|type[|count]. Lines are grouped by file so that
        // each .resx is written once, with its resources in spec order.
        foreach (var line in File.ReadAllLines(args[0])) {
            if (line.Trim() == "") continue;
            var p = line.Split('|');
            if (!byFile.ContainsKey(p[0])) byFile[p[0]] = new List<string[]>();
            byFile[p[0]].Add(p);
        }
        foreach (var kv in byFile) {
            var path = Path.Combine(args[1], kv.Key + ".resx");
            // The UTF8Encoding(false) argument writes the file with no byte-order mark.
            using (var rw = new ResXResourceWriter(new StreamWriter(path, false, new System.Text.UTF8Encoding(false)))) {
                foreach (var p in kv.Value) {
                    switch (p[2]) {
                        case "Icon": rw.AddResource(p[1], BlankIcon()); break;
                        case "ImageListStreamer":
                            // The fourth field gives the number of 16-pixel images in the list.
                            rw.AddResource(p[1], new BlankImageStream(int.Parse(p[3]), 16)); break;
                        default: rw.AddResource(p[1], Blank(16)); break;
                    }
                }
            }
            Console.WriteLine(path);
        }
    }
}
