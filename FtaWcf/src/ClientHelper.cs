/*
 * Holds one shared client callback; each Register call overwrites the previous one.
 */
using FtaWcf.Contract;

namespace FtaWcf.Server
{
    public static class ClientHelper
    {
        public static IFtaInterfaceCallBack CallBack { get; set; }
    }
}
