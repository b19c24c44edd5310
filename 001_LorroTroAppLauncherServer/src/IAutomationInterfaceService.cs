/*
 * Declares the WCF contract for the launcher's service: one operation per exported test engine
 * function, plus Initialize and IsAlive. Native status codes and handles pass through as plain
 * integers and IntPtr values, so the meaning of each number belongs to the library. Handles
 * obtained from an open operation are reused across calls and released by the matching close.
 */
namespace LorroTro.AutomationInterface.Contract
{
    using System;
    using System.ServiceModel;

    /// <summary>
    /// The service the launcher hosts at net.tcp://localhost:7788/Launch. The CSR_TEDirect_* operations
    /// forward to the CSR test engine libraries (TestEngine.dll for USB and SPI, uEnergyTest.dll for uEnergy).
    /// </summary>
    [ServiceContract]
    public interface IAutomationInterfaceService
    {
        [OperationContract]
        void Initialize();

        [OperationContract]
        bool IsAlive();

        [OperationContract]
        uint CSR_TEDirect_USB_openTestEngine(int transport, string transportDevice, uint dataRate, int retryTimeOut, int usbTimeOut);

        [OperationContract]
        int CSR_TEDirect_USB_radiotestBle(uint handle, ushort command, byte channel, byte txLength, byte txPayload);

        [OperationContract]
        int CSR_TEDirect_USB_hqGetBleRxPktCount(uint handle, int timeout, ref ushort pktCount);

        [OperationContract]
        int CSR_TEDirect_USB_closeTestEngine(uint handle);

        /// <summary>
        /// Under WCF each ref argument is sent with the request and its new value is returned in
        /// the reply, so maxLen and count come back updated along with the two lists.
        /// </summary>
        [OperationContract]
        int CSR_TEDirect_SPI_teGetAvailableSpiPorts(ref ushort maxLen, ref string ports, ref string trans, ref ushort count);

        [OperationContract]
        uint CSR_TEDirect_SPI_openTestEngineSpiTrans(string trans, int multi);

        [OperationContract]
        int CSR_TEDirect_SPI_radiotestBle(uint handle, ushort command, byte channel, byte txLength, byte txPayload);

        [OperationContract]
        int CSR_TEDirect_SPI_hqGetBleRxPktCount(uint handle, int timeout, ref ushort pktCount);

        [OperationContract]
        int CSR_TEDirect_SPI_closeTestEngine(uint handle);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetGetTransports(ref ushort maxLen, ref string ports, ref string trans, ref ushort count);

        /// <summary>
        /// The handle comes back through the ref argument; the return value is the library's
        /// status.
        /// </summary>
        [OperationContract]
        int CSR_TEDirect_uEnergy_uetOpen(string connOpts, string csKeyFile, ref IntPtr handle);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetLoadPtFirmware(IntPtr handle, string filePath, byte useCsCache);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetGetPtFwCsVersion(IntPtr handle, string filePath, ref ushort csVersion);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetRadTxStart(IntPtr handle, byte channel, byte txLength, byte payload, ushort numPackets);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetRadRxStart(IntPtr handle, byte channel);

        /// <summary>
        /// numPackets and rssiAverage carry the receive results back; reserved is passed through
        /// both ways as well.
        /// </summary>
        [OperationContract]
        int CSR_TEDirect_uEnergy_uetRadRxGetResults(IntPtr handle, ref ushort numPackets, ref short rssiAverage, ref int reserved);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetRadStop(IntPtr handle);

        [OperationContract]
        int CSR_TEDirect_uEnergy_uetClose(IntPtr handle);
    }
}
