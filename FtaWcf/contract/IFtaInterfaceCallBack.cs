using System.ServiceModel;

namespace FtaWcf.Contract
{
    /// <summary>
    /// Called by the server's idle loop, outside any client call, with each maximum firmness read.
    /// </summary>
    public interface IFtaInterfaceCallBack
    {
        [OperationContract(IsOneWay = true)]
        void OnFirmnessReading(float firmness);
    }
}
