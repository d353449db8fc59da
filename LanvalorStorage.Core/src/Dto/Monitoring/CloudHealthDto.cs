/*
 * Cloud health result from IRemoteStoreService.CheckStatus, as status text plus an ok flag.
 */
namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class CloudHealthDto
    {
        public string ServiceStatus { get; set; }

        public bool ServiceOk { get; set; }
    }
}
