/*
 * Bit numbers passed to FTABitStatus to query single device flags.
 */
namespace FtaWcf.Server
{
    public struct FtaBitStatus
    {
        public const int FirmnessReadingAvailable = 1;
        public const int IsConnectedToSerialPort = 3;
    }
}
