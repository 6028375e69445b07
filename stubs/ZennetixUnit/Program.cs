// STAND-IN for the ZENNETIX unit (see UnitServer.cs). Usage:
//   mono ZennetixUnit.exe [--address A] [--port P] [--name N] [--format F]
// --address: where to listen (default all), --port: default 9899, --name: the unit's name,
// --format: every converter's video format code, an index into ControlDialog's list (default 1).
using System;
using System.Net;
using System.Threading;

namespace ZennetixUnit {
	public static class Program {
		public static void Main(string[] args)
		{
			var address = IPAddress.Any;
			int port = 9899, format = 1;
			var name = "ZENNETIX";
			for (var i = 0; i + 1 < args.Length; i += 2) {
				switch (args[i]) {
					case "--address": address = IPAddress.Parse(args[i + 1]); break;
					case "--port": port = int.Parse(args[i + 1]); break;
					case "--name": name = args[i + 1]; break;
					case "--format": format = int.Parse(args[i + 1]); break;
				}
			}
			var server = new UnitServer(address, port, name, format);
			server.Start();
			Console.WriteLine("ZENNETIX stand-in '{0}' listening on {1}:{2}", name, address, server.Port);
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
