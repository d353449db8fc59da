/*
 * Declares P/Invoke bindings to the native FTA_DLL.dll, which the server and form call directly
 * with no wrapping. The library is loaded on the first call to any of these, so a missing DLL
 * surfaces as a DllNotFoundException at that call, not at process start.
 */
using System;
using System.Runtime.InteropServices;

namespace FtaWcf.Server
{
    public class FtaOperations
    {
        public static bool IsInitialized { get; set; }

        [DllImport("FTA_DLL.dll")]
        public static extern void FTAInit();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTAQuit();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTASetup();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTAGraph();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTABack();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTACancel();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTAZeroScale();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTADoFirmnessReading();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTADoFirmnessAndMass();

        [DllImport("FTA_DLL.dll")]
        public static extern void FTACancelMass();

        [DllImport("FTA_DLL.dll")]
        public static extern Int16 FTACalendar();

        /// <summary>
        /// Status passes this raw value to clients unchanged.
        /// </summary>
        [DllImport("FTA_DLL.dll")]
        public static extern int FTAStatus();

        /// <summary>
        /// Takes a bit number such as those in FtaBitStatus; the form treats any result above zero
        /// as the flag being set.
        /// </summary>
        [DllImport("FTA_DLL.dll")]
        public static extern int FTABitStatus(int num);

        [DllImport("FTA_DLL.dll")]
        public static extern float FTAReadSize();

        [DllImport("FTA_DLL.dll")]
        public static extern float FTAReadMass();

        [DllImport("FTA_DLL.dll")]
        public static extern float FTAReadMaxFirmness();
    }
}
