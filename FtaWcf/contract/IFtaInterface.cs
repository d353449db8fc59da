using System.ServiceModel;

namespace FtaWcf.Contract
{
    /// <summary>
    /// The FTA firmness tester as served by FtaWcf.Server.exe. Readings are pushed to the last client
    /// that called Register, through IFtaInterfaceCallBack.
    /// </summary>
    [ServiceContract(CallbackContract = typeof(IFtaInterfaceCallBack), SessionMode = SessionMode.Required)]
    public interface IFtaInterface
    {
        [OperationContract]
        void Register();

        [OperationContract]
        void Initialize();

        /// <summary>
        /// The driver's FTAStatus bitmask (bit 3, value 4: connected to the serial port).
        /// </summary>
        int Status { [OperationContract] get; }

        [OperationContract]
        void DoFirmnessReading();

        [OperationContract]
        void ProbeUp();

        [OperationContract]
        void Cancel();

        [OperationContract]
        void Quit();

        [OperationContract]
        void SetUp();
    }
}
