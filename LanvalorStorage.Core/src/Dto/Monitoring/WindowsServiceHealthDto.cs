/*
 * Health of a Windows service, as status text plus an ok flag.
 */
namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class WindowsServiceHealthDto
    {
        public string ServiceStatus { get; set; }

        public bool ServiceOk { get; set; }
    }
}
