/*
 * Declares the contracts both sides of the transport share: the settings they read, and the
 * request and reply, which carry text contents and a failure reason.
 */
namespace DorroVia.Client.StoreIntegration
{
    /// <summary>
    /// Configuration/security/transaction sort of information
    /// </summary>
    public interface IConfiguration
    {
        int MaxResponseWaitSeconds { get; }
        /// <summary>
        /// The client connects to this address, and the listener binds to it when it parses as an
        /// IP address.
        /// </summary>
        string StoreIntegrationServiceIpAddress { get; }
        int StoreIntegrationServiceTcpPort { get; }
        string SiteId { get; }
        string Password { get; }
        string Token { get; }
        bool ProcessUnencryptedRequests { get; }
    }

    public interface IServiceRequest
    {
        string RequestContents { get; }
    }

    public interface IServiceResponse
    {
        string ReplyContents { get;  }
        string FailReason { get; }
    }
}
