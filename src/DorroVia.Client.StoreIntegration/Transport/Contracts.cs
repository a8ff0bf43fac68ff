/*
 * Declares the server-side contracts: a listener that starts, stops and raises FulfillRequest for
 * each request, and a socket server that raises ValidConnection for each accepted socket, plus
 * their delegates.
 */
using System.Net; 

namespace DorroVia.Client.StoreIntegration.Transport
{
    public interface IRequestListener
    {
        event FinishedListeningHandler OnFinishedListening;
        event ServiceFulfillmentHandler FulfillRequest;

        bool IsActive { get; }

        void StopListening();

        void StartListening();
        void StartListening(IPAddress bindingIpAddress, int tcpPort);
    }

    public interface ISocketServer
    {
        event ConnectionHandler ValidConnection;
        bool Listen(string ip, int port);
        void Abort();
    }

    public delegate IServiceResponse ServiceFulfillmentHandler(IServiceRequest serviceRequest);

    public delegate void FinishedListeningHandler();
}
