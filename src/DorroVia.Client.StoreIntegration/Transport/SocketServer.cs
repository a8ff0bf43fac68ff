/*
 * Accepts TCP connections on one IPv4 address and port and hands each accepted socket to the
 * ValidConnection subscriber. Listen binds with a backlog of 10 and starts an asynchronous accept.
 * Each completed accept starts the next one before calling the subscriber, so a slow handler does
 * not hold up new connections. Abort sets a flag and closes the listening socket, which stops the
 * accept chain. Abort leaves the socket field set, so an aborted instance cannot listen again.
 */
using System;
using System.Net;
using System.Net.Sockets;

using log4net;
namespace DorroVia.Client.StoreIntegration.Transport
{
    public delegate void ConnectionHandler(Socket sock);
   
    public class SocketServer : ISocketServer
    {
        public event ConnectionHandler ValidConnection;
        
        Socket m_server = null;
        bool m_aborted = false;

        #region "Bizness Binding"

        private ILog Logger { get; set; }

        public SocketServer(ILog logger)
        {
            if (logger == null) throw new ArgumentNullException(@"logger");

            Logger = logger;
        }

        public bool Listen(string ip, int port)
        {
            // Returns false without binding when this instance already has a socket, including
            // after Abort.
            if (m_server != null) return false;

            try
            {
                m_server = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                m_server.Bind(new IPEndPoint(IPAddress.Parse(ip), port));
                m_server.Listen(10);
                Logger.DebugFormat(@"SocketServer Listening On: {0}:{1}", ip, port);
                m_server.BeginAccept(new AsyncCallback(OnEndAccept), null);
            }
            catch (Exception e)
            {
                Logger.Fatal(e);
                // On failure the socket is closed and cleared, so Listen can be tried again.
                if (m_server != null) m_server.Close();
                m_server = null;
                return false;
            }

            return true;
        }
       
        private void OnEndAccept(IAsyncResult ar)
        {
            Socket sock = null;

            try
            {
                if (m_aborted)
                {
                    Logger.Debug(@"SocketServer.OnEndAccept: Abort Detected; Exiting");
                    return;
                }

                sock = m_server.EndAccept(ar);
                if (sock != null)
                {
                    m_server.BeginAccept(new AsyncCallback(OnEndAccept),null);
                    
                    if (ValidConnection != null)
                    {
                        ValidConnection(sock);
                    }
                }
            }
            catch (Exception e)
            {
                Logger.Fatal(e);
                if (!m_aborted)
                {
                    // After any other error the accept chain is restarted, so the server keeps
                    // accepting.
                    m_server.BeginAccept(new AsyncCallback(OnEndAccept),null);
                }
            }
        }

        public void Abort()
        {
            if (m_server != null)
            {
                try
                {
                    Logger.Debug(@"SocketServer Abort");
                    // The flag is set before Close, so the accept callback that the close
                    // completes sees it and returns without starting another accept.
                    m_aborted = true;
                    m_server.Close();
                }
                catch (Exception e)
                {
                    Logger.Fatal(e);
                }
            }
        }

        #endregion
    }
}
