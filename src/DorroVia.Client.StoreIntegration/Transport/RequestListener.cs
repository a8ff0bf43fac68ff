/*
 * Runs the server side of the transport. StartListening starts a thread that creates a
 * SocketServer, subscribes ProcessConnection to its accepted connections, and then blocks on an
 * AutoResetEvent until StopListening signals it. Each connection is handled on the accept callback
 * thread: the request is read and turned into an IServiceRequest, and the FulfillRequest
 * subscriber gets it. The reply is then framed and sent back before the socket is closed. The
 * unpack flag chooses between framed, hashed requests and raw UTF-8 text taken as the request
 * contents; replies are framed in both modes.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using log4net;
using log4net.Config;
using System.Text;

namespace DorroVia.Client.StoreIntegration.Transport
{
    public class RequestListener : IRequestListener
    {
        public event FinishedListeningHandler OnFinishedListening;
        public event ServiceFulfillmentHandler FulfillRequest;

        SocketServer m_socketServer = null;
        Thread m_serverThread = null;
        /// <summary>
        /// StopListening sets this so the server thread can leave its wait and be joined.
        /// </summary>
        AutoResetEvent m_threadHold = null;
        
        #region "Bizness Bindings"

        ILog Logger { get; set; }
        IConfiguration Configuration { get; set; }
        /// <summary>
        /// True means requests arrive as frames built by Common; false means the raw bytes are the
        /// request text.
        /// </summary>
        bool m_unpack = true;

        // default constructor
        public RequestListener()
        {
            Configuration cfg = new Configuration();
            // Validity is checked before logging is set up, so an invalid configuration throws
            // before anything is logged.
            if (cfg.IsValid == false) throw new ApplicationException(@"Configuration Is Invalid");

            // setup and announce logger
            log4net.Config.XmlConfigurator.Configure();
            Logger = LogManager.GetLogger(@"StoreIntegration");
            if (Logger.IsInfoEnabled)
            {
                var assy = System.Reflection.Assembly.GetCallingAssembly();
                var info = new System.IO.FileInfo(assy.Location);
                var ver = assy.GetName().Version;

                Logger.Info(new string('*', 80));
                Logger.InfoFormat(@"{0}:v{1} - {2:MM/dd/yyyy hh:mm tt}", info.Name, ver.ToString(), info.LastWriteTime);

                if (Logger.IsDebugEnabled)
                {
                    Logger.DebugFormat(@"CONFIG={0}", cfg);
                }
            }
            Configuration = cfg;
        }

        /// <summary>
        /// Null arguments are rejected. The unpack flag defaults to true, as it is with the
        /// parameterless constructor.
        /// </summary>
        public RequestListener(IConfiguration configuration, ILog logger, bool unpack=true)
        {
            m_unpack = unpack;

            if (configuration == null) throw new ArgumentNullException(@"configuration");
            if (logger == null) throw new ArgumentNullException(@"logger");

            Logger = logger;
            Configuration = configuration;
        }

        public bool IsActive
        {
            // The socket server is created inside the server thread, so this becomes true only
            // after that thread has run, and it becomes false in StopListening.
            get { return (m_socketServer != null); }
        }

        /// <summary>
        /// Does nothing when no socket server exists. OnFinishedListening fires after Abort and
        /// before the server thread is released.
        /// </summary>
        public void StopListening()
        {
            if (m_socketServer != null)
            {
                // Ask the server to abort
                m_socketServer.Abort();

                // Trigger the event
                if (OnFinishedListening != null)
                { 
                    OnFinishedListening();
                }

                // Set Member To Null
                m_socketServer = null;

                // Make Sure Thread Exits
                m_threadHold.Set();
                // The Set above releases the thread's WaitOne, so this Join returns; if Listen had
                // failed, the thread has already ended and Join returns at once. Clearing the
                // field lets StartListening run again.
                m_serverThread.Join();
                m_serverThread = null;
            }
        }

        public void StartListening()
        {
            
            if (m_serverThread != null) throw new ApplicationException(@"Already Listening");

            System.Net.IPAddress bindingIpAddress = null;

            string ip = Configuration.StoreIntegrationServiceIpAddress;
            if (string.IsNullOrEmpty(ip) == false)
            {
                // An empty or unparsable address leaves bindingIpAddress null, and the overload
                // below then binds to the host's first IPv4 address.
                if (System.Net.IPAddress.TryParse(ip, out bindingIpAddress) == false)
                {
                    Logger.WarnFormat(@"Configured Value (StoreIntegrationServiceIpAddress) Invalid: {0}", ip);
                }
            }
            
            int tcpPort = Configuration.StoreIntegrationServiceTcpPort;
            StartListening(bindingIpAddress, tcpPort);
        }

        public void StartListening(System.Net.IPAddress bindingIpAddress, int tcpPort)
        {
            if (m_serverThread != null) throw new ApplicationException(@"Already Listening");

            // default
            if (bindingIpAddress == null)
            {
                bindingIpAddress = LocalHostIpAddress();
            }

            // Create A Thread To Manage The Server
            m_threadHold = new AutoResetEvent(false);
            // The thread owns the SocketServer while listening lasts. Any exception inside it is
            // logged and ends the thread without reaching the caller.
            m_serverThread = new Thread(new ThreadStart(() =>
                {
                    try
                    {
                        m_socketServer = new SocketServer(Logger);
                        m_socketServer.ValidConnection += new ConnectionHandler(ProcessConnection);
                        // Listen returns false when binding fails; the thread then logs the
                        // failure and exits without waiting.
                        if (m_socketServer.Listen(bindingIpAddress.ToString(), tcpPort))
                        {
                            Logger.Info(@"Request Listener Ready");

                            // hold this thread until our Set() method comes back to unblock us
                            m_threadHold.WaitOne();
                            Logger.Debug(@"Thread Event Signaled .. time to exit");
                        }
                        else
                        {
                            Logger.Error(@"Store Integration Service Listener Failed To Start");
                        }
                    }
                    catch (Exception e)
                    {
                        Logger.Fatal(e);
                    }
                }));

            // Actually Start The Listener Thread
            m_serverThread.SetApartmentState(ApartmentState.MTA);
            m_serverThread.Start();
        }

        /// <summary>
        /// SocketServer calls this for each accepted socket. It owns that socket and shuts it down
        /// and closes it in the finally block.
        /// </summary>
        void ProcessConnection(Socket s)
        {
            try
            {
                // Get The Request
                byte[] received = new byte[8191];

                // Read until the length that heads the message has arrived, or the peer closes; an
                // unpacked request has no length, so it is what has arrived
                int receivedBytes = 0, bytesRead;
                // In framed mode the loop runs until the eight length bytes are in and at least
                // that many bytes have arrived. In raw mode it stops once the socket has no more
                // bytes waiting.
                do
                {
                    // The buffer starts at 8191 bytes and doubles whenever it is full; a
                    // 20000-byte request grows it to 16382 and then to 32764.
                    if (receivedBytes == received.Length) Array.Resize(ref received, received.Length * 2);
                    // Receive returns 0 when the peer has closed, which ends the loop.
                    bytesRead = s.Receive(received, receivedBytes, received.Length - receivedBytes, SocketFlags.None);
                    receivedBytes += bytesRead;
                }
                while (bytesRead > 0 && (m_unpack ? (receivedBytes < 8 || receivedBytes < BitConverter.ToInt64(received, 0)) : s.Available > 0));
                Logger.InfoFormat(@"Transport.Server - Received Request from InStoreWebService ({0} bytes)", receivedBytes);

                // Convert The Request Into C# Object
                string failReason = string.Empty;
                IServiceRequest request = null;
                if (m_unpack)
                {
                    // A frame that fails its checks gives null and a fail reason. A frame holding
                    // a response instead of a request also casts to null.
                    request = Common.UnpackageAndDeserialize(received, receivedBytes, ref failReason, Logger) as IServiceRequest;
                }
                else
                {
                    // Raw mode decodes every received byte as UTF-8, with no length or hash check.
                    request = new ServiceRequest() { RequestContents = System.Text.Encoding.UTF8.GetString(received, 0, receivedBytes) };
                    Logger.DebugFormat(@"Service Request content = {0}", request.RequestContents);
                }
                
                // Send It On Down
                IServiceResponse reply;
                if (request == null)
                {
                    reply = new ServiceResponse() { FailReason = !String.IsNullOrEmpty(failReason) ? failReason : "Unspecified Failure In Transport To XmlPollingClient" };
                }
                else
                {
                    // Send The Request On Down To The Fulfillment Portion Of This Service
                    if (FulfillRequest != null)
                    {
                        // If several handlers subscribe, the reply is the value returned by the
                        // last one invoked.
                        reply = FulfillRequest(request);
                        if (reply == null) reply = new ServiceResponse() { FailReason = @"Service Provider Returned Empty Reply" };
                    }
                    else
                    {
                        reply = new ServiceResponse() { FailReason = @"No Fulfillment Subscriber" };
                    }
                }

                // Send Back The Reply
                SendReplyToClient(s, reply);
            }
            catch (Exception e)
            {
                Logger.Fatal(e);
                // An exception while reading or handling is returned to the client as a fail reply
                // holding the exception message.
                SendReplyToClient(s, new ServiceResponse() { FailReason = string.Format(@"Oops, something went wrong: {0}", e.Message) });
            }
            finally
            {
                // Free Resources
                try
                {
                    Logger.Debug(@" ... Finally: Socket.Shutdown.Close");
                    s.Shutdown(SocketShutdown.Both);
                    s.Close();
                }
                catch (Exception e)
                {
                    Logger.Fatal(e);
                }
            }
        }

        /// <summary>
        /// The reply is framed by Common even when the request arrived as raw text, and a send
        /// error is logged, not thrown.
        /// </summary>
        void SendReplyToClient(Socket s, IServiceResponse serviceResponse)
        {
            try
            {
                if (IsStillConnected(s) == false)
                {
                    Logger.Error(@"Client Has Disconnected And Will Not Receive The Reply - Too Bad");
                    return;
                }

                byte[] rawData = Common.SerializeAndPackage(serviceResponse, Logger);
                s.SendTimeout = 500;
                Logger.DebugFormat(@"Sending Reply to Client; Length={0}b; SendTimeout={1}, Blocking={2}", rawData.Length, s.SendTimeout, s.Blocking);
                s.Send(rawData);
                Logger.InfoFormat(@"Transport.Server - Returning Response to InStoreWebService: ({0})", serviceResponse);
            }
            catch (Exception e)
            {
                Logger.Fatal(e);
            }
        }
        #endregion

        #region "Utility"

        /// <summary>
        /// Array.Find returns null when the host has no IPv4 address.
        /// </summary>
        static IPAddress LocalHostIpAddress()
        {
            // the server's socket is IPv4, so the host's first IPv4 address
            return Array.Find(Dns.GetHostEntry(Dns.GetHostName()).AddressList, a => a.AddressFamily == AddressFamily.InterNetwork);
        }

        static bool IsStillConnected(Socket s)
        {
            try
            {
                // Poll with SelectRead reports true when the peer has closed as well as when data
                // is waiting. Readable with nothing available therefore means closed, and any
                // other state counts as connected; a socket error also counts as disconnected.
                return !(s.Available == 0 && s.Poll(1, SelectMode.SelectRead));
            }
            catch (SocketException)
            {
                return false;
            }
        }
        #endregion
    }
}
