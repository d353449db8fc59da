/*
 * Master settings supplied by IConfigReaderService. They cover the maximum file size, route prefix
 * and route, a policy comment, the container name, and the notification recipients, server URL and
 * password.
 */
namespace LanvalorStorage.Core.Dto
{
    public class MasterConfigurationDto
    {
        /// <summary>
        /// The parameter maxfileSize fills MaxFileSize. Every value is stored as given, and all
        /// properties stay settable after construction.
        /// </summary>
        public MasterConfigurationDto(int maxfileSize, string masterRoutePrefix, string masterRoute, string policyComment, string containerName, string notificationToEmails, string notificationServerBaseUrl, string notificationServerPassword)
        {
            MaxFileSize = maxfileSize;
            MasterRoutePrefix = masterRoutePrefix;
            MasterRoute = masterRoute;
            PolicyComment = policyComment;
            ContainerName = containerName;
            NotificationToEmails = notificationToEmails;
            NotificationServerBaseUrl = notificationServerBaseUrl;
            NotificationServerPassword = notificationServerPassword;
        }

        public int MaxFileSize { get; set; }
        public string MasterRoutePrefix { get; set; }
        public string MasterRoute { get; set; }
        public string PolicyComment { get; set; }
        public string ContainerName { get; set; }
        public string NotificationToEmails { get; set; }
        public string NotificationServerBaseUrl { get; set; }
        public string NotificationServerPassword { get; set; }
    }
}
