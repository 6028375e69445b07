// STAND-IN: this is not the ZENNETIX unit. The unit is a device that cannot be had here; this small
// TCP server answers the packets LGCtrl sends, written from LGCtrl.cs, over one unit state shared by
// every connection: a name, logo slots 0-255 with their images, converters 0-6 and the flash budget.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using FenveLia.Products.ZENNETIX;

namespace ZennetixUnit {
	public sealed class UnitServer {
		private const int Converters = 7;
		private const int MaxPacket = 32768;
		private sealed class Slot {
			public bool Enable;
			public short X, Y, KeyLevel = 100, Format, Mode;
			public byte[] Name = new byte[16];
			public byte[] Image;
		}
		private readonly object sync = new object();
		private readonly Slot[] slots = new Slot[256];
		private readonly int[] assign = new int[Converters];
		private readonly bool[] keyer = new bool[Converters];
		private readonly int[] convFormat = new int[Converters];
		private readonly string name;
		private readonly TcpListener listener;
		private readonly List<TcpClient> clients = new List<TcpClient>();
		// The logo being uploaded: its slot, format, mode, buffer and the bytes received so far.
		private int upId = -1, upFormat, upMode, upCount;
		private byte[] upData;

		public UnitServer(IPAddress address, int port, string name, int format)
		{
			this.name = name;
			for (var i = 0; i < slots.Length; i++) slots[i] = new Slot();
			for (var i = 0; i < Converters; i++) convFormat[i] = format;
			listener = new TcpListener(address, port);
		}

		public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

		/// <summary>A flash that fails to write: an upload that ends leaves its slot empty.</summary>
		public bool FlashFails { get; set; }

		[DllImport("libc")]
		private static extern int setsockopt(IntPtr socket, int level, int name, ref int value, int length);

		public void Start()
		{
			// The unit sits on Ethernet. On loopback the segment size is 64 KiB, and Linux then holds the
			// window shut until LGCtrl's 64 KiB buffer is empty, while LGCtrl waits for a whole
			// AppendLogoData packet: so the segment size is set to Ethernet's (TCP_MAXSEG), on Linux.
			try {
				var mss = 1460;
				setsockopt(listener.Server.Handle, 6, 2, ref mss, 4);
			} catch (Exception) {
			}
			listener.Start();
			new Thread(() => {
				try {
					while (true) {
						var client = listener.AcceptTcpClient();
						lock (clients) clients.Add(client);
						new Thread(() => Serve(client)) { IsBackground = true }.Start();
					}
				} catch (SocketException) {
				} catch (ObjectDisposedException) {
				}
			}) { IsBackground = true }.Start();
		}

		/// <summary>The unit goes off: it listens no more and drops its connections.</summary>
		public void Stop()
		{
			listener.Stop();
			lock (clients) {
				foreach (var client in clients) client.Close();
			}
		}

		private void Serve(TcpClient client)
		{
			client.NoDelay = true;
			using (client)
			using (var stream = client.GetStream()) {
				try {
					var header = new byte[8];
					while (ReadAll(stream, header)) {
						var cmd = (Command)BitConverter.ToInt32(header, 0);
						var body = new byte[Math.Max(0, BitConverter.ToInt32(header, 4))];
						if (!ReadAll(stream, body)) break;
						var replies = Handle(cmd, body);
						for (var i = 0; i < replies.Length; i++) {
							// LGCtrl takes one image packet per 200 ms poll, and only once all of it has
							// come; the unit sends them at that pace, so they never pile up in its buffer.
							if (i > 0) Thread.Sleep(250);
							stream.Write(replies[i], 0, replies[i].Length);
						}
					}
				} catch (IOException) {
				}
			}
		}

		private static bool ReadAll(Stream stream, byte[] buf)
		{
			for (int done = 0, n; done < buf.Length; done += n) {
				if ((n = stream.Read(buf, done, buf.Length - done)) <= 0) return false;
			}
			return true;
		}

		private static byte[] Packet(Command cmd, params byte[][] parts)
		{
			var list = new List<byte>(BitConverter.GetBytes((int)cmd));
			var length = 0;
			foreach (var p in parts) length += p.Length;
			list.AddRange(BitConverter.GetBytes(length));
			foreach (var p in parts) list.AddRange(p);
			return list.ToArray();
		}

		private static byte[][] Ok() { return new[] { Packet(Command.Result) }; }
		private static byte[][] Error(Command cmd, int code)
		{
			return new[] { Packet(Command.Result, BitConverter.GetBytes((int)cmd), BitConverter.GetBytes(code)) };
		}
		private static byte[][] Value(Command cmd, int value) { return new[] { Packet(cmd, BitConverter.GetBytes(value)) }; }

		/// <summary>The payload length each command takes; -1 for any length.</summary>
		private static int Length(Command cmd)
		{
			switch (cmd) {
				case Command.GetUnitName: case Command.ClearAllLogos: case Command.PollCheck: return 0;
				case Command.SetKeyLevel: return 8;
				case Command.SetPosition: case Command.SetInserter: case Command.RegisterLogo: return 12;
				case Command.SetLogoName: case Command.AppendLogoData: return -1;
				default: return 4;
			}
		}

		private byte[][] Handle(Command cmd, byte[] body)
		{
			if (!Enum.IsDefined(typeof(Command), cmd) || cmd == Command.Result) return Error(cmd, 1);
			var need = Length(cmd);
			if ((need >= 0 && body.Length != need) || (cmd == Command.SetLogoName && (body.Length < 5 || body.Length > 20))) return Error(cmd, 2);
			var a = body.Length >= 4 ? BitConverter.ToInt32(body, 0) : 0;
			var b = body.Length >= 8 ? BitConverter.ToInt32(body, 4) : 0;
			var c = body.Length >= 12 ? BitConverter.ToInt32(body, 8) : 0;
			lock (sync) {
				switch (cmd) {
					case Command.GetUnitName:
						return new[] { Packet(cmd, Encoding.ASCII.GetBytes(name + "\0")) };
					case Command.PollCheck:
						return Value(cmd, upId < 0 ? 0 : 1);
					case Command.ClearAllLogos:
						for (var i = 0; i < slots.Length; i++) slots[i] = new Slot();
						return Ok();
					case Command.AppendLogoData:
						if (upId < 0) return Error(cmd, 1);
						var k = Math.Min(body.Length, upData.Length - upCount);
						Buffer.BlockCopy(body, 0, upData, upCount, k);
						upCount += k;
						if (upCount == upData.Length) {
							var done = slots[upId];
							done.Enable = !FlashFails;
							done.Format = (short)upFormat;
							done.Mode = (short)upMode;
							done.Image = upData;
							upId = -1;
						}
						return Ok();
					case Command.GetAssign: case Command.GetKeyer: case Command.GetConvFormat: case Command.SetInserter:
						if (a < 0 || a >= Converters) return Error(cmd, 3);
						if (cmd == Command.GetAssign) return Value(cmd, assign[a]);
						if (cmd == Command.GetKeyer) return Value(cmd, keyer[a] ? 1 : 0);
						if (cmd == Command.GetConvFormat) return Value(cmd, convFormat[a]);
						if (b < 0 || b >= slots.Length) return Error(cmd, 3);
						assign[a] = b;
						keyer[a] = c != 0;
						return Ok();
				}
				// Every other command names a logo slot first.
				if (a < 0 || a >= slots.Length) return Error(cmd, 3);
				var slot = slots[a];
				switch (cmd) {
					case Command.GetLogoInfo:
						var info = new List<byte>();
						foreach (var v in new[] { (short)(slot.Enable ? 1 : 0), slot.X, slot.Y, slot.KeyLevel, slot.Format, slot.Mode }) {
							info.AddRange(BitConverter.GetBytes(v));
						}
						info.AddRange(slot.Name);
						return new[] { Packet(cmd, info.ToArray()) };
					case Command.SetLogoName:
						slot.Name = new byte[16];
						Buffer.BlockCopy(body, 4, slot.Name, 0, Math.Min(16, body.Length - 4));
						return Ok();
					case Command.SetPosition:
						slot.X = (short)b;
						slot.Y = (short)c;
						return Ok();
					case Command.SetKeyLevel:
						slot.KeyLevel = (short)b;
						return Ok();
					case Command.DeleteLogoInfo:
						slots[a] = new Slot();
						return Ok();
					case Command.RegisterLogo:
						if (b < 0 || b > 3 || c < 0 || c > 3) return Error(cmd, 3);
						var used = 0;
						for (var i = 0; i < slots.Length; i++) {
							if (i != a && slots[i].Enable) used += LGConst.GetNeedSectors((Format)slots[i].Format, (Mode)slots[i].Mode);
						}
						if (used + LGConst.GetNeedSectors((Format)b, (Mode)c) > LGConst.MaxSectors) return Error(cmd, 8);
						var size = LGConst.ImageSize((Format)b, (Mode)c);
						upId = a;
						upFormat = b;
						upMode = c;
						upCount = 0;
						upData = new byte[(size.Width + 63) / 64 * 64 * size.Height * 4];
						return Ok();
					default: // GetLogoData: a header-only reply, then the image in AppendLogoData packets.
						if (slot.Image == null) return Error(cmd, 3);
						var replies = new List<byte[]> { Packet(cmd) };
						for (var at = 0; at < slot.Image.Length; at += MaxPacket) {
							var part = new byte[Math.Min(MaxPacket, slot.Image.Length - at)];
							Buffer.BlockCopy(slot.Image, at, part, 0, part.Length);
							replies.Add(Packet(Command.AppendLogoData, part));
						}
						return replies.ToArray();
				}
			}
		}
	}
}
