/*
 * Exposes the CSR test engine functions over WCF. Most operations hand their arguments straight to
 * a P/Invoke declaration and return its status or handle as received. The USB and SPI operations
 * share the TestEngine.dll imports and differ only in how the uint handle is obtained:
 * openTestEngine for USB and openTestEngineSpiTrans for SPI. The uEnergy operations use
 * uEnergyTest.dll, whose open call returns a status and writes an IntPtr handle through a ref
 * argument. A client opens, uses and closes a handle in separate calls, and the two list
 * operations go through GetLists, which sizes the buffers and turns them into strings.
 */
namespace LorroTro.AppLauncher.Server
{
    using System;
    using System.Runtime.InteropServices;
    using System.ServiceModel;
    using System.Text;
    using LorroTro.AutomationInterface.Contract;

    /// <summary>
    /// Forwards each CSR_TEDirect_* operation to the function of the same name in the CSR test engine
    /// libraries: TestEngine.dll for USB and SPI, uEnergyTest.dll for uEnergy. One instance serves every
    /// call, and the handles live in the libraries, so they persist from one call to the next.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single)]
    public class AutomationInterfaceService : IAutomationInterfaceService
    {
        /// <summary>
        /// Matches both teGetAvailableSpiPorts and uetGetTransports, so GetLists can drive either
        /// one; the native code fills the two byte arrays and writes maxLen and count back.
        /// </summary>
        private delegate int ListFunction(ref ushort maxLen, byte[] ports, byte[] trans, ref ushort count);

        /// <summary>
        /// Returns the handle itself as a uint rather than a status; no CharSet is given here or
        /// below, so string arguments are marshalled with the DllImport default character set.
        /// </summary>
        [DllImport("TestEngine.dll")]
        private static extern uint openTestEngine(int transport, string transportDevice, uint dataRate, int retryTimeOut, int usbTimeOut);
        [DllImport("TestEngine.dll")]
        private static extern int radiotestBle(uint handle, ushort command, byte channel, byte txLength, byte txPayload);
        [DllImport("TestEngine.dll")]
        private static extern int hqGetBleRxPktCount(uint handle, int timeout, ref ushort pktCount);
        [DllImport("TestEngine.dll")]
        private static extern int closeTestEngine(uint handle);
        [DllImport("TestEngine.dll")]
        private static extern int teGetAvailableSpiPorts(ref ushort maxLen, byte[] ports, byte[] trans, ref ushort count);
        [DllImport("TestEngine.dll")]
        private static extern uint openTestEngineSpiTrans(string trans, int multi);

        [DllImport("uEnergyTest.dll")]
        private static extern int uetGetTransports(ref ushort maxLen, byte[] ports, byte[] trans, ref ushort count);
        /// <summary>
        /// Unlike openTestEngine, this returns a status and writes the handle through the ref
        /// argument; the IntPtr means something only to uEnergyTest.dll inside this process.
        /// </summary>
        [DllImport("uEnergyTest.dll")]
        private static extern int uetOpen(string connOpts, string csKeyFile, ref IntPtr handle);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetLoadPtFirmware(IntPtr handle, string filePath, byte useCsCache);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetGetPtFwCsVersion(IntPtr handle, string filePath, ref ushort csVersion);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetRadTxStart(IntPtr handle, byte channel, byte txLength, byte payload, ushort numPackets);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetRadRxStart(IntPtr handle, byte channel);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetRadRxGetResults(IntPtr handle, ref ushort numPackets, ref short rssiAverage, ref int reserved);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetRadStop(IntPtr handle);
        [DllImport("uEnergyTest.dll")]
        private static extern int uetClose(IntPtr handle);

        public void Initialize()
        {
            // Nothing to prepare: the libraries are loaded on their first call and keep their handles.
        }

        /// <summary>
        /// Returns true whenever the call reaches the service, so a client learns that the server
        /// is missing from a failed call, not from false.
        /// </summary>
        public bool IsAlive()
        {
            return true;
        }

        public uint CSR_TEDirect_USB_openTestEngine(int transport, string transportDevice, uint dataRate, int retryTimeOut, int usbTimeOut)
        {
            return openTestEngine(transport, transportDevice, dataRate, retryTimeOut, usbTimeOut);
        }

        public int CSR_TEDirect_USB_radiotestBle(uint handle, ushort command, byte channel, byte txLength, byte txPayload)
        {
            return radiotestBle(handle, command, channel, txLength, txPayload);
        }

        public int CSR_TEDirect_USB_hqGetBleRxPktCount(uint handle, int timeout, ref ushort pktCount)
        {
            return hqGetBleRxPktCount(handle, timeout, ref pktCount);
        }

        public int CSR_TEDirect_USB_closeTestEngine(uint handle)
        {
            return closeTestEngine(handle);
        }

        public int CSR_TEDirect_SPI_teGetAvailableSpiPorts(ref ushort maxLen, ref string ports, ref string trans, ref ushort count)
        {
            return GetLists(teGetAvailableSpiPorts, ref maxLen, ref ports, ref trans, ref count);
        }

        public uint CSR_TEDirect_SPI_openTestEngineSpiTrans(string trans, int multi)
        {
            return openTestEngineSpiTrans(trans, multi);
        }

        /// <summary>
        /// Calls the same TestEngine.dll function as the USB operation; only the way the handle was
        /// opened differs.
        /// </summary>
        public int CSR_TEDirect_SPI_radiotestBle(uint handle, ushort command, byte channel, byte txLength, byte txPayload)
        {
            return radiotestBle(handle, command, channel, txLength, txPayload);
        }

        public int CSR_TEDirect_SPI_hqGetBleRxPktCount(uint handle, int timeout, ref ushort pktCount)
        {
            return hqGetBleRxPktCount(handle, timeout, ref pktCount);
        }

        public int CSR_TEDirect_SPI_closeTestEngine(uint handle)
        {
            return closeTestEngine(handle);
        }

        public int CSR_TEDirect_uEnergy_uetGetTransports(ref ushort maxLen, ref string ports, ref string trans, ref ushort count)
        {
            return GetLists(uetGetTransports, ref maxLen, ref ports, ref trans, ref count);
        }

        /// <summary>
        /// The handle written back to the client is the one the later uEnergy operations expect,
        /// ending with uetClose.
        /// </summary>
        public int CSR_TEDirect_uEnergy_uetOpen(string connOpts, string csKeyFile, ref IntPtr handle)
        {
            return uetOpen(connOpts, csKeyFile, ref handle);
        }

        public int CSR_TEDirect_uEnergy_uetLoadPtFirmware(IntPtr handle, string filePath, byte useCsCache)
        {
            return uetLoadPtFirmware(handle, filePath, useCsCache);
        }

        public int CSR_TEDirect_uEnergy_uetGetPtFwCsVersion(IntPtr handle, string filePath, ref ushort csVersion)
        {
            return uetGetPtFwCsVersion(handle, filePath, ref csVersion);
        }

        public int CSR_TEDirect_uEnergy_uetRadTxStart(IntPtr handle, byte channel, byte txLength, byte payload, ushort numPackets)
        {
            return uetRadTxStart(handle, channel, txLength, payload, numPackets);
        }

        public int CSR_TEDirect_uEnergy_uetRadRxStart(IntPtr handle, byte channel)
        {
            return uetRadRxStart(handle, channel);
        }

        /// <summary>
        /// All three counters go to the library and come back in the reply, reserved included.
        /// </summary>
        public int CSR_TEDirect_uEnergy_uetRadRxGetResults(IntPtr handle, ref ushort numPackets, ref short rssiAverage, ref int reserved)
        {
            return uetRadRxGetResults(handle, ref numPackets, ref rssiAverage, ref reserved);
        }

        public int CSR_TEDirect_uEnergy_uetRadStop(IntPtr handle)
        {
            return uetRadStop(handle);
        }

        public int CSR_TEDirect_uEnergy_uetClose(IntPtr handle)
        {
            return uetClose(handle);
        }

        /// <summary>
        /// The list functions fill two caller-owned buffers of maxLen bytes with comma-separated lists.
        /// When maxLen is too small they set it to the length they need and fill nothing, so the call is
        /// repeated with buffers of that size.
        /// </summary>
        private static int GetLists(ListFunction function, ref ushort maxLen, ref string ports, ref string trans, ref ushort count)
        {
            byte[] portBuffer, transBuffer;
            int status;
            // Example: a caller passing maxLen 0 gets empty buffers on the first pass; if the
            // function sets maxLen to 48, the second pass allocates 48 bytes each, and if maxLen
            // stays at 48 the loop ends. Only the status of the last pass is returned, and the
            // final maxLen reaches the caller.
            do
            {
                portBuffer = new byte[maxLen];
                transBuffer = new byte[maxLen];
                status = function(ref maxLen, portBuffer, transBuffer, ref count);
            } while (maxLen > portBuffer.Length);
            // Keeps the text before the first NUL; a buffer with no NUL yields the whole buffer,
            // and a zero-length buffer yields an empty string.
            ports = Encoding.ASCII.GetString(portBuffer).Split('\0')[0];
            trans = Encoding.ASCII.GetString(transBuffer).Split('\0')[0];
            return status;
        }
    }
}
