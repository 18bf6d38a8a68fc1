// Stand-in for the door controllers' SDK, the COM library imported as FalcoNetworkLib.
// It holds only the members that TransactionServer calls. FalcoTransactionsServer listens, while
// Active, on a loopback UDP port for events from the controllers that were added, and queues them;
// FalcoTransactionsClient hands them out one by one. FalcoCommandClient asks a controller for one
// card's record. The controller itself is the device stand-in in stubs/controller, which speaks
// this text protocol:
//   event  (controller -> SDK)      EVENT <mac> <door> <yyyy> <mm> <dd> <hh> <mi> <ss> <card> <code> <ptr>
//   query  (SDK -> controller)      GETCARD <door> <card>
//   answer (controller -> SDK)      CARD <card> <timezone>   or   NOCARD <card>
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace FalcoNetworkLib
{
    public delegate void _IFalcoTransactionsClientEvents_OnTransactionAvailableEventHandler(ref bool acknowledged);

    public class FalcoTransactionsServer
    {
        // The port controllers send their events to; FALCO_SDK_PORT overrides it.
        public static int Port = int.Parse(Environment.GetEnvironmentVariable("FALCO_SDK_PORT") ?? "2007");

        private readonly HashSet<string> macs = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private UdpClient listener;

        public bool Active
        {
            get { return listener != null; }
            set
            {
                if (value == Active) return;
                if (value)
                {
                    listener = new UdpClient(new IPEndPoint(IPAddress.Loopback, Port));
                    new Thread(Listen) { IsBackground = true }.Start(listener);
                }
                else
                {
                    listener.Close();
                    listener = null;
                }
            }
        }

        public int AddController(string mac, ref string msgErr)
        {
            if (string.IsNullOrEmpty(mac)) { msgErr = "No MAC address"; return -1; }
            lock (macs) macs.Add(mac.Trim());
            msgErr = "";
            return 0;
        }

        private void Listen(object state)
        {
            var udp = (UdpClient)state;
            var from = new IPEndPoint(IPAddress.Any, 0);
            try
            {
                while (true)
                {
                    string[] f = Encoding.ASCII.GetString(udp.Receive(ref from)).Trim().Split(' ');
                    bool known;
                    lock (macs) known = f.Length == 12 && f[0] == "EVENT" && macs.Contains(f[1]);
                    if (!known) continue;
                    var t = new Transaction { DeviceIP = from.Address.ToString() };
                    t.Door = int.Parse(f[2]); t.Year = int.Parse(f[3]); t.Month = int.Parse(f[4]);
                    t.Day = int.Parse(f[5]); t.Hour = int.Parse(f[6]); t.Minute = int.Parse(f[7]);
                    t.Second = int.Parse(f[8]); t.Card = long.Parse(f[9]); t.Code = int.Parse(f[10]);
                    t.Pointer = long.Parse(f[11]);
                    FalcoTransactionsClient.Enqueue(t);
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }
    }

    internal class Transaction
    {
        public string DeviceIP;
        public int Door, Year, Month, Day, Hour, Minute, Second, Code;
        public long Card, Pointer;
    }

    public class FalcoTransactionsClient
    {
        private static readonly Queue<Transaction> queue = new Queue<Transaction>();
        private static event Action Queued;

        // Like a COM event source, the client raises its event on the thread that created it.
        private readonly SynchronizationContext context = SynchronizationContext.Current;

        public event _IFalcoTransactionsClientEvents_OnTransactionAvailableEventHandler OnTransactionAvailable;

        public FalcoTransactionsClient()
        {
            Queued += () =>
            {
                if (context != null) context.Post(_ => Raise(), null); else Raise();
            };
        }

        private void Raise()
        {
            bool acknowledged = false;
            var handler = OnTransactionAvailable;
            if (handler != null) handler(ref acknowledged);
        }

        internal static void Enqueue(Transaction t)
        {
            lock (queue) queue.Enqueue(t);
            var queued = Queued;
            if (queued != null) queued();
        }

        // Takes the oldest queued event. Returns the number of events still queued after it, or -1
        // (and leaves the arguments as they were) when nothing is queued.
        public int GetTransaction(ref long pointer, ref string deviceIP, ref int door, ref int year, ref int month,
            ref int day, ref int hour, ref int minute, ref int second, ref long card, ref int code)
        {
            Transaction t;
            int left;
            lock (queue)
            {
                if (queue.Count == 0) return -1;
                t = queue.Dequeue();
                left = queue.Count;
            }
            pointer = t.Pointer; deviceIP = t.DeviceIP; door = t.Door; year = t.Year; month = t.Month;
            day = t.Day; hour = t.Hour; minute = t.Minute; second = t.Second; card = t.Card; code = t.Code;
            return left;
        }
    }

    public struct CardDbStruct
    {
        public int AccessTimeZone;
    }

    public class FalcoCommandClient
    {
        // Asks the controller at ip:port for one card. Returns 0 with the card's record, 1 when the
        // controller has no such card, and -1 with msg set when it doesn't answer.
        public int FalcoQuickGetCardDb(string ip, string port, int doorId, int cardNo, ref CardDbStruct cardDb, ref string msg)
        {
            using (var udp = new UdpClient(0))
            {
                udp.Client.ReceiveTimeout = 1000;
                byte[] query = Encoding.ASCII.GetBytes("GETCARD " + doorId + " " + cardNo);
                try
                {
                    udp.Send(query, query.Length, new IPEndPoint(IPAddress.Parse(ip), int.Parse(port)));
                    var from = new IPEndPoint(IPAddress.Any, 0);
                    string[] f = Encoding.ASCII.GetString(udp.Receive(ref from)).Trim().Split(' ');
                    if (f[0] != "CARD") return 1;
                    cardDb.AccessTimeZone = int.Parse(f[2]);
                    return 0;
                }
                catch (Exception ex) when (ex is SocketException || ex is FormatException)
                {
                    msg = ex.Message;
                    return -1;
                }
            }
        }
    }
}
