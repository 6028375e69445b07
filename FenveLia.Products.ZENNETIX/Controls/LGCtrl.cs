/*
 * Drives a logo-inserter unit over TCP. The command methods build a request from a command code,
 * an Int32 payload length and Int32 or ASCII fields, then pass it to SendCommand. SendCommand
 * reads back a reply whose 8-byte header holds a command and a payload length, and it holds
 * lockCmd for the whole exchange so commands from different threads cannot read each other's
 * replies. Connect or ConnectAsync must run first; until a socket exists, commands throw.
 * SendLogoImage registers a logo synchronously, then streams its pixels and polls the unit's state
 * on a pool thread, reporting through IsFlashWriting and ThrewException.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
namespace FenveLia.Products.ZENNETIX.Controls
{
	/// <summary>
	/// LGコントロールコンポーネント
	/// </summary>
	public sealed class LGCtrl
		: Component
	{
		private const int MaxNameLength = 15;
		/// <summary>
		/// Bytes of image data carried by each AppendLogoData packet in SendLogoImage.
		/// </summary>
		private const int SendDataSize = 32768;
		/// <summary>
		/// Milliseconds between state polls in SendLogoImage and between reads in GetLogoImage.
		/// </summary>
		private const int PollInterval = 200;
		private const int TimeOut = 1800000;
		private const int ReceiveTimeOut = 30000;
		/// <summary>
		/// Null before the first connect, after Close, and after SendCommand drops a broken
		/// exchange; in those states IsConnected is false and commands throw.
		/// </summary>
		private Socket socket = null; // 接続ソケット
		/// <summary>
		/// Kept with Address so SendCommand can redial the same endpoint when the peer has closed.
		/// </summary>
		private int port = 0; // ポート番号
		/// <summary>
		/// Guards the socket field and each send-and-receive pair, so a reply is always read by the
		/// command that sent the request.
		/// </summary>
		private object lockCmd = new object();
		private bool isFlashWriting = false;
		private IPAddress address = null;
		private System.ComponentModel.IContainer components = null;
		/// <summary>
		/// 接続イベントデリゲート
		/// </summary>
		private EventHandler connected;
		/// <summary>
		/// 接続イベント
		/// </summary>
		public event EventHandler Connected {
			// Subscriptions change under lock(this), so handlers added or removed from several
			// threads do not overwrite one another.
			add {
				lock(this) {
					this.connected += value;
				}
			}
			remove {
				lock(this) {
					this.connected -= value;
				}
			}
		}
		/// <summary>
		/// Raised on a pool thread by ConnectAsync as well as SendLogoImage; with no handler
		/// attached, the failure is dropped.
		/// </summary>
		private EventHandler<ThreadExceptionEventArgs> threw;
		/// <summary>
		/// 例外発生イベント
		/// </summary>
		public event EventHandler<ThreadExceptionEventArgs> ThrewException {
			add {
				lock(this) {
					this.threw += value;
				}
			}
			remove {
				lock(this) {
					this.threw -= value;
				}
			}
		}
		/// <summary>
		/// コンストラクタ
		/// </summary>
		public LGCtrl()
		{
			InitializeComponent();
			// IPAddress.None marks "never connected" until Connect or ConnectAsync stores a real
			// endpoint.
			this.Address = IPAddress.None;
			// トレースを発生のたびにフラッシュ
			Trace.AutoFlush = true;
		}
		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="container">コンテナ</param>
		public LGCtrl(System.ComponentModel.IContainer container)
		{
			// Registering with the container makes disposing the container also dispose this
			// component.
			container.Add(this);
			InitializeComponent();
			this.Address = IPAddress.None;
			// トレースを発生のたびにフラッシュ
			Trace.AutoFlush = true;
		}
		/// <summary>
		/// 接続状態を返す
		/// </summary>
		[
			EditorBrowsable(EditorBrowsableState.Never),
			Browsable(false),
		]
		public Boolean IsConnected {
			get {
				// Socket.Connected reflects the last socket operation, so a peer that has just
				// closed still reads as connected until the next send or receive.
				Boolean isOk = true;
				isOk &= (this.socket != null);
				if (isOk) {
					lock (this.lockCmd) {
						isOk &= this.socket.Connected;
					}
				}
				return isOk;
			}
		}
		/// <summary>
		/// フラッシュへロゴ書き込み実行中か
		/// </summary>
		[
			EditorBrowsable(EditorBrowsableState.Never),
			Browsable(false),
		]
		public Boolean IsFlashWriting {
			get { return this.isFlashWriting; }
			private set { this.isFlashWriting = value; }
		}
		/// <summary>
		/// 接続先Address
		/// </summary>
		[
			EditorBrowsable(EditorBrowsableState.Advanced),
			Browsable(false),
		]
		public IPAddress Address {
			get { return this.address; }
			private set { this.address = value; }
		}
		/// <summary>
		/// インサータが有効か確認する
		/// </summary>
		/// <param name="converter">コンバータ番号(1～6)</param>
		/// <returns>true: 有効</returns>
		public Boolean GetKeyerState(int converter)
		{
			LogWriteCommand(Command.GetKeyer, converter);
			var list = new List<Byte>(Command.GetKeyer.GetBytes());
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(converter));
			Byte[] packet = list.ToArray();
			byte[] recv = this.SendCommand(packet);
			// A 12-byte reply is the 8-byte header plus one Int32 at offset 8, and a value of 1
			// means enabled. Any other length, including the empty array left by a dropped
			// connection, reads as disabled.
			if (recv.Length == 12) {
				return BitConverter.ToInt32(recv, 8) == 1;
			} else {
				return false;
			}
		}
		/// <summary>
		/// ロゴの位置を設定
		/// </summary>
		/// <param name="id">ロゴ番号(16～39)</param>
		/// <param name="position">xy座標(走査線単位)</param>
		public void SetPosition(int id, Point position)
		{
			LogWriteCommand(Command.SetPosition, id, position);
			var list = new List<Byte>(Command.SetPosition.GetBytes());
			// A payload length of 12 covers the three Int32 fields that follow: id, X and Y.
			list.AddRange(BitConverter.GetBytes(12));
			list.AddRange(BitConverter.GetBytes(id));
			list.AddRange(BitConverter.GetBytes(position.X));
			list.AddRange(BitConverter.GetBytes(position.Y));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// キーレベルを設定
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		/// <param name="level">キーレベル(0-100)</param>
		public void SetKeyLevel(int id, int level)
		{
			LogWriteCommand(Command.SetKeyLevel, id, level);
			var list = new List<Byte>(Command.SetKeyLevel.GetBytes());
			list.AddRange(BitConverter.GetBytes(8));
			list.AddRange(BitConverter.GetBytes(id));
			list.AddRange(BitConverter.GetBytes(level));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// インサータを切り替える
		/// </summary>
		/// <param name="converter">コンバータ番号(1～6)</param>
		/// <param name="id">ロゴ番号</param>
		/// <param name="output">出力か(真:出力、偽:入力)</param>
		public void SetInserter(int converter, int id, Boolean output)
		{
			LogWriteCommand(Command.SetInserter, id, output);
			var list = new List<Byte>(Command.SetInserter.GetBytes());
			list.AddRange(BitConverter.GetBytes(12));
			list.AddRange(BitConverter.GetBytes(converter));
			list.AddRange(BitConverter.GetBytes(id));
			list.AddRange(BitConverter.GetBytes(output ? 1 : 0));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// ロゴの名前を設定
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		/// <param name="title">ロゴの名前(ASCII)</param>
		public void SetLogoName(int id, String title)
		{
			// SetLogoNameの転送フィールド数が16文字だが最低1byte足して17文字転送しないと表示がおかしくなるので、ここで短くしておく
			title = title.Substring(0, Math.Min(title.Length, MaxNameLength));
			LogWriteCommand(Command.SetLogoName, id, title);
			var list = new List<Byte>(Command.SetLogoName.GetBytes());
			// The length counts the Int32 id, the characters and the terminating zero; for
			// example, "ABC" gives 4 + 3 + 1 = 8, and a 20-character title, cut to 15, gives 20.
			list.AddRange(BitConverter.GetBytes(4 + title.Length + 1));
			list.AddRange(BitConverter.GetBytes(id));
            // Encoding.ASCII turns any non-ASCII character into '?', so each character still
            // becomes exactly one byte and the length above stays right.
            list.AddRange(Encoding.ASCII.GetBytes(title + '\0'));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// レジストにロゴ情報の登録
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		/// <param name="image">ロゴ画像</param>
		/// <param name="format">フォーマット</param>
		/// <param name="mode">モード</param>
		public void SendLogoImage(int id, Bitmap image, Format format, Mode mode)
		{
			// Cleared before registering, so if SendCommandMessage throws on an error reply, the
			// flag stays false and no upload starts.
			this.IsFlashWriting = false;
			LogWriteCommand(Command.RegisterLogo, id, format, mode);
			var list = new List<Byte>(Command.RegisterLogo.GetBytes());
			list.AddRange(BitConverter.GetBytes(12));
			list.AddRange(BitConverter.GetBytes(id));
			list.AddRange(BitConverter.GetBytes(ToInt32(format)));
			list.AddRange(BitConverter.GetBytes(ToInt32(mode)));
			Byte[] packet = list.ToArray();
			this.SendCommandMessage(packet);
			this.IsFlashWriting = true;
			// Only the padded width is sent to the unit; the height and pixel layout come from
			// this size.
			Size imageSize = LGConst.ImageSize(format, mode);
			// 画像を取り込む
			var data = new byte[image.Width * image.Height * 4];
			// Locking as Format32bppArgb converts any source format to 4 bytes per pixel, which
			// matches the Width*Height*4 size of data.
			BitmapData bdata = image.LockBits(new Rectangle(0, 0, image.Width, image.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
			Marshal.Copy(bdata.Scan0, data, 0, data.Length);
			image.UnlockBits(bdata);
			// 転送サイズ
			imageSize.Width = (imageSize.Width + 63) & 0xFFC0;
			// 転送画像バッファの確保
			byte[] buf = new byte[imageSize.Width * imageSize.Height * 4];
			// Rows are copied clipped to the smaller of the two sizes; a larger source image is
			// cropped at the right and bottom.
			int cw = Math.Min(imageSize.Width, image.Width);
			int ch = Math.Min(imageSize.Height, image.Height);
			for (int m = 0; m < ch; m++) {
				Buffer.BlockCopy(data,
				                 m * image.Width * 4,
				                 buf,
				                 m * imageSize.Width * 4,
				                 cw * 4);
			}
			// The upload and the flash poll run on a pool thread, so this method returns before
			// the flash write ends. Callers track completion through IsFlashWriting and
			// ThrewException, and handlers run on the pool thread.
			ThreadPool.QueueUserWorkItem(_ => {
			                             	try {
			                             		int size = 0;
			                             		// A list copy of buf, so GetRange can slice each
			                             		// chunk.
			                             		var temp = new List<Byte>(buf);
			                             		do {
			                             			// Reuses the list that carried the RegisterLogo
			                             			// packet; it is cleared so each packet starts with
			                             			// the command code.
			                             			list.Clear();
			                             			list.AddRange(Command.AppendLogoData.GetBytes());
			                             			// The last chunk takes whatever is left; a 768×480
			                             			// buffer of 1474560 bytes goes as 45 chunks of
			                             			// 32768. An empty buffer still sends one zero-length
			                             			// chunk, because the loop tests after sending.
			                             			int k = Math.Min(buf.Length - size, SendDataSize);
			                             			list.AddRange(BitConverter.GetBytes(k));
			                             			list.AddRange(temp.GetRange(size, k).ToArray());
			                             			size += k;
			                             			this.SendCommand(list.ToArray());
			                             			Application.DoEvents();
			                             			Thread.Sleep(1);
			                             		} while(size < buf.Length);
			                             		Boolean isOk = false;
			                             		var sw = System.Diagnostics.Stopwatch.StartNew();
			                             		do {
			                             			Thread.Sleep(PollInterval);
			                             			Application.DoEvents();
			                             			// A state of 0 means the unit has finished. The -1
			                             			// returned for a malformed reply keeps the loop
			                             			// polling until TimeOut (1800000 ms, 30 minutes).
			                             			isOk = (GetState() == 0);
			                             		} while (!isOk && sw.ElapsedMilliseconds < TimeOut);
			                             		sw.Stop();
			                             		System.Diagnostics.Trace.TraceInformation("Elapsed:"+sw.ElapsedMilliseconds);
			                             		if (!isOk) {
			                             			if (this.threw != null) {
			                             				this.threw(this, new ThreadExceptionEventArgs(
			                             				           	new TimeoutException(ExceptionMessages.FlashWriteTimeout)));
			                             			}
			                             		}
			                             	} catch(Exception x) {
			                             		// A lost connection or a failed command is reported
			                             		// like the time-out, not left to end the process.
			                             		if (this.threw != null) {
			                             			this.threw(this, new ThreadExceptionEventArgs(x));
			                             		}
			                             	} finally {
			                             		this.IsFlashWriting = false;
			                             	}
			                             });
		}
		/// <summary>
		/// レジストからロゴ情報を読み込む
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		/// <param name="format">フォーマット</param>
		/// <param name="mode">モード</param>
		/// <returns>ロゴ画像</returns>
		public Bitmap GetLogoImage(int id, Format format, Mode mode)
		{
			var size = LGConst.ImageSize(format, mode);
			// Rounds the width up to a multiple of 64 with integer division (720 becomes 768),
			// giving the same padded row that SendLogoImage sends.
			int w = (size.Width + 63) / 64 * 64;
			int h = size.Height;
			int length = w * h * 4;
			LogWriteCommand(Command.GetLogoData, id, format, mode);
			var list = new List<Byte>(Command.GetLogoData.GetBytes());
			// Only the id is sent; format and mode serve only to size the expected image and the
			// returned bitmap.
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(id));
			Byte[] packet = list.ToArray();
			Byte[] data = SendCommand(packet);
			// An 8-byte header-only reply means the image follows as separate AppendLogoData
			// packets, which ReceiveData collects.
			if (data.Length == 8) {
				var temp = new List<Byte>();
				using(var progress = new DialogProgress()) {
					progress.Value = 0;
					progress.Max = length;
					progress.Show();
					progress.Refresh();
					var sw = Stopwatch.StartNew();
					do {
						Application.DoEvents();
						int count = temp.Count;
						temp.AddRange(this.ReceiveData());
						// The wait ends once no data has come for ReceiveTimeOut (30 s, as long as
						// ReceiveData waits), so a stalled image does not hold the caller.
						if (count < temp.Count) {
							sw.Restart();
						}
						progress.Value = temp.Count;
						progress.Refresh();
						Thread.Sleep(PollInterval);
					} while (sw.ElapsedMilliseconds < ReceiveTimeOut && temp.Count < length);
					sw.Stop();
					Debug.Print("Elapsed:" + sw.ElapsedMilliseconds.ToString());
					// A short image is a failed read, not a picture.
					if (temp.Count < length) {
						throw new TimeoutException();
					}
					// The rows are unpadded from stride w to size.Width. cw always equals
					// size.Width here, since w is never smaller, and any bytes received beyond
					// length are ignored.
					var dest = new Byte[size.Width * size.Height * 4];
					var image = new Bitmap(size.Width, size.Height, PixelFormat.Format32bppArgb);
					Byte[] src = temp.ToArray();
					int cw = Math.Min(w, size.Width);
					for (int i = 0; i < h; i++) {
						Buffer.BlockCopy(src,
						                 i * w * 4,
						                 dest,
						                 i * size.Width * 4,
						                 cw * 4);
					}
					BitmapData bdata = image.LockBits(new Rectangle(0, 0, size.Width, size.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
					Marshal.Copy(dest, 0, bdata.Scan0, dest.Length);
					image.UnlockBits(bdata);
					return image;
				}
			} else {
				// 何かの例外か、ダミーデータ(キャッシュ出来ないわけじゃないので。。)
				return new Bitmap(100, 100, PixelFormat.Format32bppArgb);
			}
		}
		/// <summary>
		/// ロゴ書き込みを中断し画像表示に戻す
		/// </summary>
		public void Abort()
		{
		}
		/// <summary>
		/// ロゴ情報を削除
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		public void Delete(int id)
		{
			LogWriteCommand(Command.DeleteLogoInfo, id);
			var list = new List<Byte>(Command.DeleteLogoInfo.GetBytes());
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(id));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// インサータアサインを求める
		/// </summary>
		/// <param name="converter">コンバータ番号(1～6)</param>
		/// <returns>コンバータ毎の現在のインサータ設定</returns>
		public int GetAssign(int converter)
		{
			LogWriteCommand(Command.GetAssign, converter);
			var list = new List<Byte>(Command.GetAssign.GetBytes());
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(converter));
			var packet = list.ToArray();
			var recv = SendCommand(packet);
			// Returns -1 for a malformed or empty reply, so a failure can be told apart from a
			// real assignment value.
			if (recv.Length == 12) {
				return BitConverter.ToInt32(recv, 8);
			} else {
				return -1;
			}
		}
		/// <summary>
		/// ロゴ情報を取得する
		/// </summary>
		/// <param name="id">ロゴ番号</param>
		/// <returns>ロゴ情報</returns>
		public LogoData GetLogoInfo(int id)
		{
			LogWriteCommand(Command.GetLogoInfo, id);
			var list = new List<Byte>(Command.GetLogoInfo.GetBytes());
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(id));
			Byte[] packet = list.ToArray();
			var recv = this.SendCommand(packet);
			// 36 bytes is the 8-byte header, six Int16 fields (12 bytes) and the 16-byte name.
			if (36 <= recv.Length) {
				var logo = new LogoData();
				// Reply fields are Int16 values at offsets 8 to 18, followed by a 16-byte ASCII
				// name at offset 20. A shorter reply, such as a Result error, reads as an empty
				// slot.
				logo.Enable = BitConverter.ToInt16(recv, 8) == 1;
				logo.Position = new Point(BitConverter.ToInt16(recv, 10), BitConverter.ToInt16(recv, 12));
				logo.KeyLevel = BitConverter.ToInt16(recv, 14);
				// ToFormat and ToMode throw ArgumentOutOfRangeException for values outside 0 to 3,
				// and that exception leaves GetLogoInfo.
				logo.Format = ToFormat(BitConverter.ToInt16(recv, 16));
				logo.Mode = ToMode(BitConverter.ToInt16(recv, 18));
				String title = Encoding.ASCII.GetString(recv, 20, 16);
				// A name without a zero byte is kept as all 16 characters, untrimmed.
				if (title.IndexOf('\0') >= 0) {
					title = title.Substring(0, title.IndexOf('\0')).TrimEnd();
				}
				logo.Title = title;
				return logo;
			} else return LogoData.Default;
		}
		/// <summary>
		/// 名称を取得
		/// </summary>
		/// <returns>名称</returns>
		public String GetUnitName()
		{
			LogWriteCommand(Command.GetUnitName);
			var list = new List<Byte>(Command.GetUnitName.GetBytes());
			list.AddRange(BitConverter.GetBytes(0));
			Byte[] packet = list.ToArray();
			var recv = this.SendCommand(packet);
			if (8 < recv.Length) {
				// The reply's payload length must be positive and match the received bytes
				// exactly. For example, an 18-byte reply with a length of 10 yields 9 characters,
				// with the final byte, the terminator, dropped.
				int value = BitConverter.ToInt32(recv, 4);
				if (0 < value && (recv.Length - value == 8)) {
					return Encoding.ASCII.GetString(recv, 8, value - 1);
				}
			}
			return String.Empty;
		}
		/// <summary>
		/// サーバと接続する
		/// </summary>
		/// <param name="address">接続先Address</param>
		/// <param name="port">接続先Port番号(9899)</param>
		/// <exception cref="System.ArgumentException"></exception>
		/// <exception cref="System.Exception">ソケット未生成</exception>
		/// <exception cref="System.IO.IOException"></exception>
		public void Connect(IPAddress address, Int32 port)
		{
			// IPEndPoint's constructor already rejects a port outside 0 to 65535, so through this
			// overload that case fails with ArgumentOutOfRangeException before the check in
			// Connect(IPEndPoint) runs.
			this.Connect(new IPEndPoint(address, port));
		}
		/// <summary>
		/// サーバとの接続を切る
		/// </summary>
		public void Close()
		{
			// After this, SendCommand throws until a new connection is made.
			lock (this.lockCmd) {
				if (this.socket != null) {
					this.socket.Close();
					this.socket = null;
				}
			}
		}
		/// <summary>
		/// 非同期Connect
		/// </summary>
		/// <param name="address"></param>
		/// <param name="port"></param>
		public void ConnectAsync(IPAddress address, int port)
		{
			var ep = new IPEndPoint(address, port);
			ThreadPool.QueueUserWorkItem(_ => {
			                             	// The new socket is connected on a local variable
			                             	// first, so the existing connection stays usable until
			                             	// the new one succeeds.
			                             	Socket socket = null;
			                             	try {
			                             		socket = CreateSocket();
			                             		socket.Connect(ep);
			                             		this.Close();
			                             		this.socket = socket;
			                             		socket = null;
			                             		this.Address = ep.Address;
			                             		this.port = ep.Port;
			                             		// Connected is raised on the pool thread, after
			                             		// Address and port already name the new endpoint.
			                             		if (this.connected != null) {
			                             			this.connected(this, EventArgs.Empty);
			                             		}
			                             	} catch(Exception x) {
			                             		if (this.threw != null) {
			                             			this.threw(this, new ThreadExceptionEventArgs(x));
			                             		}
			                             	} finally {
			                             		// Only a socket that failed to connect is left here.
			                             		if (socket != null) {
			                             			socket.Close();
			                             		}
			                             		socket = null;
			                             	}
			                             });
		}
		/// <summary>
		/// サーバと接続する
		/// </summary>
		/// <param name="endpoint">接続先Address、Port</param>
		/// <exception cref="System.ArgumentException"></exception>
		/// <exception cref="System.Exception">ソケット未生成</exception>
		/// <exception cref="System.IO.IOException"></exception>
		public void Connect(IPEndPoint endpoint)
		{
			if (endpoint == null || 65535 < endpoint.Port || endpoint.Port < 0) {
				throw new ArgumentException();
			}
			// The old socket is closed but stays in the field until it is replaced below. If
			// Connect then throws, the field holds the new unconnected socket, so IsConnected
			// reads false.
			lock (this.lockCmd) {
				if (this.socket != null) {
					this.socket.Close();
				}
			}
			try {
				lock (this.lockCmd) {
					this.socket = CreateSocket();
					this.socket.Connect(endpoint);
				}
				// Stored only after a successful connect, since SendCommand redials this endpoint.
				this.Address = endpoint.Address;
				this.port = endpoint.Port;
			} catch(Exception x) {
				Debug.Print(x.Message);
				throw;
			}
		}
		/// <summary>
		/// 映像OUT端子トランジションのフォーマットを取得する
		/// </summary>
		/// <param name="converter">コンバータ番号(1～6)</param>
		/// <returns></returns>
		public int GetConvFormat(int converter)
		{
			LogWriteCommand(Command.GetConvFormat, converter);
			var list = new List<Byte>(Command.GetConvFormat.GetBytes());
			list.AddRange(BitConverter.GetBytes(4));
			list.AddRange(BitConverter.GetBytes(converter));
			var recv = SendCommand(list.ToArray());
			if (recv.Length == 12) {
				return BitConverter.ToInt32(recv, 8);
			} else {
				// A malformed or empty reply returns 0.
				return 0;
			}
		}
		/// <summary>
		/// ロゴ情報をすべて消す
		/// </summary>
		public void Delete()
		{
			LogWriteCommand(Command.ClearAllLogos);
			var list = new List<Byte>(Command.ClearAllLogos.GetBytes());
			// A zero payload length with no fields, as GetUnitName and GetState also send.
			list.AddRange(BitConverter.GetBytes(0));
			Byte[] packet = list.ToArray();
			this.SendCommand(packet);
		}
		/// <summary>
		/// 指定の値が範囲内にあるかを判定する
		/// </summary>
		/// <param name="value">判定値</param>
		/// <param name="min">範囲(最小値)</param>
		/// <param name="max">範囲(最大値)</param>
		/// <returns>true: 範囲内 / false: 範囲外</returns>
		private static bool RangeCheck(int value, int min, int max)
		{
			// The range is half-open: RangeCheck(3, 0, 4) is true and RangeCheck(4, 0, 4) is
			// false.
			return (min <= value && value < max);
		}
		/// <summary>
		/// コマンドを送受信する
		/// </summary>
		/// <param name="packet">送信データ</param>
		/// <returns>受信データ</returns>
		/// <exception cref="IOException"></exception>
		/// <exception cref="System.Exception">ソケット未生成</exception>
		private byte[] SendCommand(byte[] packet)
		{
			// Tested outside the lock. A Close or a dropped exchange on another thread can null
			// the field between here and its use below.
			if (this.socket != null) {
				var list = new List<Byte>();
				lock (this.lockCmd) {
					// A socket that polls readable with no bytes available has been closed by the
					// peer. It is replaced by a fresh connection to the stored Address and port
					// before the request is sent, and a failed redial throws out of this method.
					if (this.socket.Poll(0, SelectMode.SelectRead) && this.socket.Available == 0) {
						this.socket.Close();
						this.socket = CreateSocket();
						this.socket.Connect(this.Address, this.port);
					}
					this.socket.Send(packet);
					try {
						// A NetworkStream built without ownsSocket leaves the socket open when it
						// is disposed, so the connection survives each command.
						using (var reader = new NetworkStream(this.socket)) {
							// A reply that does not start within 60 s raises an IOException, which
							// is rethrown below.
							reader.ReadTimeout = 60000;
							byte[] header = new byte[8];
							// If the first read returns fewer than 8 bytes, the exchange counts as
							// disconnected, and the else branch drops the socket and returns an
							// empty array.
							int read = reader.Read(header, 0, header.Length);
							if (read == header.Length) {
								int value = BitConverter.ToInt32(header, 4);
								list.AddRange(header);
								if (value != 0) {
									int remaining = value;
									if (0 < value) {
										// Chunk size is capped by ReceiveBufferSize, which is
										// 65536 from CreateSocket.
										byte[] chunk = new byte[Math.Min(value, this.socket.ReceiveBufferSize)];
										while (0 < remaining) {
											read = reader.Read(chunk, 0, Math.Min(remaining, chunk.Length));
											if (read <= 0) {
												break;
											}
											list.AddRange(new ArraySegment<Byte>(chunk, 0, read));
											remaining -= read;
										}
									}
									// A nonzero remainder means the stream ended early or the
									// length was negative; the socket is dropped and the caller
									// gets an empty array instead of a partial reply.
									if (remaining != 0) {
										this.socket.Close();
										this.socket = null;
										System.Diagnostics.Trace.WriteLine("切断要求有");
										list.Clear();
									}
								}
							} else {
								this.socket.Close();
								this.socket = null;
								System.Diagnostics.Trace.WriteLine("切断要求有");
								list.Clear();
							}
						}
					} catch(IOException x) {
						if (x.InnerException.GetType() == typeof(SocketException)) {
							System.Diagnostics.Trace.TraceError(x.InnerException.StackTrace);
						}
						throw;
					}
				}
				// The result holds the header and payload together, so callers read the first
				// payload field at offset 8.
				return list.ToArray();
			} else {
				throw new Exception("ソケット未生成");
			}
		}
		/// <summary>
		/// コマンドを送受信する(Result)
		/// </summary>
		/// <param name="packet">送信データ</param>
		/// <exception cref="System.Exception">ソケット未生成</exception>
		private void SendCommandMessage(byte[] packet)
		{
			byte[] list = this.SendCommand(packet);
			// An 8-byte Result reply with no payload means the command succeeded.
			if (list.Length == 8 && ToCommand(list, 0) == Command.Result) {
			} else if (list.Length == 16 && ToCommand(list, 0) == Command.Result) {
				// A 16-byte Result reply carries the failed command code at offset 8 and an error
				// code at offset 12.
				Command cmd = ToCommand(list, 8);
				int result = BitConverter.ToInt32(list, 12);
				Trace.WriteLine(cmd + " Error");
				// Error codes 1, 2, 3 and 8 map to their own exception types; any other code
				// becomes an ApplicationException that names the command and the code.
				switch (result) {
					case 1:
						throw new CommandErrorExeption();
					case 2:
						throw new CommandLengthExeption();
					case 3:
						throw new ParameterOutOfRangeExeption();
					case 8:
						throw new FlashShortageExeption();
					default:
						throw new ApplicationException(String.Format(ExceptionMessages.ErrorCode, cmd, result));
				}
			} else {
				// Any other reply, including the empty array left by a dropped connection, counts
				// as a failure.
				throw new ApplicationException();
			}
		}
		private static int ToInt32(Format format)
		{
			return (int)format;
		}
		private static int ToInt32(Mode mode)
		{
			return (int)mode;
		}
		/// <summary>
		/// 値を順序型Formatに変換する
		/// </summary>
		/// <param name="value">値</param>
		/// <returns>Format型</returns>
		/// <exception cref="System.ArgumentOutOfRangeException">値がenum範囲を超えている</exception>
		private static Format ToFormat(int value)
		{
			// Only 0 to 3 pass the half-open check, so 4 or a negative value throws.
			if (!RangeCheck(value, 0, 4)) {
				throw new ArgumentOutOfRangeException("value");
			}
			return (Format)value;
		}
		/// <summary>
		/// 値を順序型Modeに変換する
		/// </summary>
		/// <param name="value">値</param>
		/// <returns>Mode型</returns>
		/// <exception cref="System.ArgumentOutOfRangeException">値がenum範囲を超えている</exception>
		private static Mode ToMode(int value)
		{
			if (!RangeCheck(value, 0, 4)) {
				throw new ArgumentOutOfRangeException("value");
			}
			return (Mode)value;
		}
		/// <summary>
		/// 値を順序型Commandに変換する
		/// </summary>
		/// <param name="value">値</param>
		/// <returns>Command型</returns>
		private static Command ToCommand(int value)
		{
			return (Command)value;
		}
		/// <summary>
		/// 値を順序型Commandに変換する
		/// </summary>
		/// <param name="value">値配列</param>
		/// <param name="startIndex">開始位置</param>
		/// <returns>Command型</returns>
		private static Command ToCommand(byte[] value, int startIndex)
		{
			return (Command)BitConverter.ToInt32(value, startIndex);
		}
		private static Socket CreateSocket()
		{
			// Each connection is IPv4 TCP with keep-alive and 64 KiB buffers; the receive size
			// also caps the chunk size in SendCommand.
			var socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
			socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
			socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, true);
			socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Debug, true);
			socket.SetSocketOption(SocketOptionLevel.Tcp, SocketOptionName.Debug, true);
			socket.ReceiveBufferSize = 65536;
			socket.SendBufferSize = 65536;
			return socket;
		}
		private IList<Byte> ReceiveData()
		{
			var lists = new List<Byte>();
			// Waits up to ReceiveTimeOut (30 s) for data; Poll takes microseconds. The header is
			// peeked first, so a packet is consumed only once it is fully buffered. Otherwise the
			// data stays queued and an empty list is returned.
			if (this.socket.Poll(ReceiveTimeOut * 1000, SelectMode.SelectRead)) {
				// At least 9 bytes must be queued, so a lone 8-byte header with an empty payload
				// is never consumed here.
				if (8 < this.socket.Available) {
					byte[] headerBuf = new byte[8];
					this.socket.Receive(headerBuf, SocketFlags.Peek);
					Command cmd = (Command)BitConverter.ToInt32(headerBuf, 0);
					int size = BitConverter.ToInt32(headerBuf, 4);
					// A packet of any other command, or one not yet fully buffered, stays at the
					// head of the queue. GetLogoImage then keeps getting empty lists until its
					// receive time-out ends the wait.
					if (cmd == Command.AppendLogoData && 0 <= size && (size <= this.socket.Available - 8)) {
						byte[] buf = new byte[size + 8];
						this.socket.Receive(buf);
						lists.AddRange(buf);
						// Only the payload is returned; the 8-byte header is stripped.
						return lists.GetRange(8, size);
					}
				}
			}
			return lists;
		}
		#region SelectPoll
		
		public int GetState()
		{
			// Unlike the other commands, this one is not logged, so the 200 ms polls in
			// SendLogoImage add no trace lines.
			var list = new List<Byte>(Command.PollCheck.GetBytes());
			list.AddRange(BitConverter.GetBytes(0));
			Byte[] packet = list.ToArray();
			var recv = this.SendCommand(packet);
			// Returns -1 for a malformed or empty reply; SendLogoImage treats that as not
			// finished.
			if (recv.Length == 12) {
				return BitConverter.ToInt32(recv, 8);
			} else {
				return -1;
			}
		}
		#endregion
		#region log write
		private static void LogWriteCommand(Command command, params object[] args)
		{
			// For example, SetKeyLevel with 3 and 50 traces "SetKeyLevel", then "3" and "50" on
			// their own lines, each indented by two tabs, with the trailing newline trimmed.
			var sb = new StringBuilder(command.ToString());
			if (0 < args.Length) {
				sb.AppendLine();
				foreach (var arg in args) {
					sb.AppendLine("\t\t" + arg);
				}
			}
			System.Diagnostics.Trace.TraceInformation(sb.ToString().TrimEnd());
		}
		#endregion
		protected override void Dispose(bool disposing)
		{
			// Only the components container is disposed here; the socket is closed only through
			// Close or a dropped exchange.
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}
	}
}
