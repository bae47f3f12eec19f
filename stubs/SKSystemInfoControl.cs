// Stand-in for the SKSystemInfo ActiveX control, which is not to be had here. It answers from this
// machine's own network stack: System.Net.NetworkInformation where it has the table, /proc/net for
// the ARP and routing tables, and iproute2's ss to reset a TCP connection.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Stubs
{
    /// <summary>
    /// Every table comes back through the ref argument as a two-dimensional array, rows in
    /// dimension 1 and columns in dimension 2, with 0 (S_OK) as the result. As in a VARIANT, a
    /// value is a string or a number: addresses and states go as their text.
    /// </summary>
    [Guid("6B459CE8-9F97-11D5-B7BA-00C0F02DFC67")]
    public class SKSystemInfoControl : SKSYSTEMINFOLib._DSKSystemInfo
    {
        private const int E_FAIL = unchecked((int)0x80004005);

        private static readonly IPGlobalProperties global = IPGlobalProperties.GetIPGlobalProperties();

        private readonly List<object[]> blackList = new List<object[]>();

        private static int Table(ref object result, int columns, IEnumerable<object[]> rows)
        {
            object[][] list = rows.ToArray();
            object[,] table = new object[list.Length, columns];
            for (int row = 0; row < list.Length; row++)
            {
                for (int column = 0; column < columns; column++)
                {
                    object value = list[row][column];
                    table[row, column] = value is string || value.GetType().IsPrimitive ? value : value.ToString();
                }
            }
            result = table;
            return 0;
        }

        /// <summary>
        /// One row per counter or setting of a statistics object: its name and value.
        /// </summary>
        private static int Counters(ref object result, object statistics)
        {
            return Table(ref result, 2, statistics.GetType().GetProperties().Select(p => new object[] { p.Name, p.GetValue(statistics) }));
        }

        /// <summary>
        /// The entries of a table in /proc/net, split into fields, without the header line.
        /// </summary>
        private static IEnumerable<string[]> ProcTable(string name)
        {
            return File.ReadAllLines("/proc/net/" + name).Skip(1).Select(line => line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries));
        }

        /// <summary>
        /// /proc/net/route writes an address as the hexadecimal of its little-endian 32-bit value.
        /// </summary>
        private static IPAddress HexAddress(string field)
        {
            return new IPAddress(Convert.ToInt64(field, 16));
        }

        private static IPv4InterfaceProperties IPv4(NetworkInterface networkInterface)
        {
            return networkInterface.GetIPProperties().GetIPv4Properties();
        }

        private static bool IsIPv4(IPAddress address)
        {
            return address.AddressFamily == AddressFamily.InterNetwork;
        }

        public int GetAddressTranslationTableInfo(ref object pvarAddressTranslationTableInfo)
        {
            return Table(ref pvarAddressTranslationTableInfo, 3, ProcTable("arp").Select(f => new object[] { f[0], f[3], f[5] }));
        }

        public int GetIcmpInfo(ref object pvarIcmpInfo)
        {
            return Counters(ref pvarIcmpInfo, global.GetIcmpV4Statistics());
        }

        public int GetInterfacesTableInfo(ref object pvarIfcTableInfo)
        {
            return Table(ref pvarIfcTableInfo, 9, NetworkInterface.GetAllNetworkInterfaces().Select(i =>
            {
                IPv4InterfaceProperties ipv4 = IPv4(i);
                IPv4InterfaceStatistics statistics = i.GetIPv4Statistics();
                return new object[]
                {
                    ipv4.Index, i.Name, i.NetworkInterfaceType, BitConverter.ToString(i.GetPhysicalAddress().GetAddressBytes()), ipv4.Mtu,
                    i.Speed, i.OperationalStatus, statistics.BytesReceived, statistics.BytesSent
                };
            }));
        }

        public int GetIpAddressTableInfo(ref object pvarIpAddrTableInfo)
        {
            return Table(ref pvarIpAddrTableInfo, 3, NetworkInterface.GetAllNetworkInterfaces().SelectMany(i => i.GetIPProperties().UnicastAddresses
                .Where(a => IsIPv4(a.Address))
                .Select(a => new object[] { a.Address, a.IPv4Mask, IPv4(i).Index })));
        }

        public int GetIpInfo(ref object pvarIpInfo)
        {
            return Counters(ref pvarIpInfo, global.GetIPv4GlobalStatistics());
        }

        public int GetIpRoutingTableInfo(ref object pvarIpRoutingTableInfo)
        {
            return Table(ref pvarIpRoutingTableInfo, 5, ProcTable("route").Select(f => new object[] { HexAddress(f[1]), HexAddress(f[7]), HexAddress(f[2]), f[0], f[6] }));
        }

        public int GetTcpConnectTableInfo(ref object pvarTcpConnTableInfo)
        {
            return Table(ref pvarTcpConnTableInfo, 5, global.GetActiveTcpConnections().Where(c => IsIPv4(c.LocalEndPoint.Address)).Select(c => new object[]
            {
                c.LocalEndPoint.Address, c.LocalEndPoint.Port, c.RemoteEndPoint.Address, c.RemoteEndPoint.Port, c.State
            }));
        }

        public int GetTcpInfo(ref object pvarTcpInfo)
        {
            return Counters(ref pvarTcpInfo, global.GetTcpIPv4Statistics());
        }

        public int GetUdpConnectTableInfo(ref object pvarUdpConnTableInfo)
        {
            return Table(ref pvarUdpConnTableInfo, 2, global.GetActiveUdpListeners().Where(e => IsIPv4(e.Address)).Select(e => new object[] { e.Address, e.Port }));
        }

        public int GetUdpInfo(ref object pvarUdpInfo)
        {
            return Counters(ref pvarUdpInfo, global.GetUdpIPv4Statistics());
        }

        public int TcpConnectionBlackListAdd(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags)
        {
            blackList.Add(new object[] { strLocalAddress, lLocalPort, strRemoteAddress, lRemotePort, lFlags });
            return 0;
        }

        public int TcpConnectionBlackListDel(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags)
        {
            object[] entry = { strLocalAddress, lLocalPort, strRemoteAddress, lRemotePort, lFlags };
            int index = blackList.FindIndex(e => e.SequenceEqual(entry));
            if (index < 0)
            {
                return E_FAIL;
            }
            blackList.RemoveAt(index);
            return 0;
        }

        public int TcpConnectionBlackListGetInfo(ref object pvarTcpConnectionBlackListInfo)
        {
            return Table(ref pvarTcpConnectionBlackListInfo, 5, blackList);
        }

        /// <summary>
        /// ss -K -H lists each socket it destroys, one a line, with no header line.
        /// </summary>
        public int TcpConnectionReset(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags)
        {
            ProcessStartInfo start = new ProcessStartInfo("ss", $"-K -t -n -H src {strLocalAddress}:{lLocalPort} dst {strRemoteAddress}:{lRemotePort}")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
            using (Process ss = Process.Start(start))
            {
                string destroyed = ss.StandardOutput.ReadToEnd();
                ss.WaitForExit();
                return ss.ExitCode == 0 && destroyed.Trim().Length > 0 ? 0 : E_FAIL;
            }
        }

        public void AboutBox()
        {
            MessageBox.Show("SKSystemInfo control: the stand-in in stubs/, reading this machine's network tables.", "About SKSystemInfo");
        }
    }
}
