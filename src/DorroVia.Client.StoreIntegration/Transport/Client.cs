/*
 * Sends one request to the store integration service over TCP and waits for its reply.
 * Common.SerializeAndPackage frames the request, which is written on a fresh connection. The reply
 * is polled for up to MaxResponseWaitSeconds and read until the whole frame has arrived, then
 * Common.UnpackageAndDeserialize checks and rebuilds it. A timeout, a bad frame or an exception
 * comes back as a ServiceResponse carrying a FailReason rather than being thrown. The connection
 * is shut down and closed in the finally block whichever way the method exits.
 */
using System;
using System.Threading;
using System.Net.Sockets;
using log4net;

namespace DorroVia.Client.StoreIntegration.Transport
{
    /// <summary>
    /// The method to call. This is the only method in the Transport layer that
    /// clients can invoke.
    /// </summary>
    public static class Client
    {
        /// <summary>
        /// The logger is used before the try block, so a null logger throws instead of producing a
        /// failure response.
        /// </summary>
        public static IServiceResponse ExecuteRequest(IServiceRequest request, IConfiguration configuration, ILog logger)
        {
            logger.Info(@"Transport.Client: Sending request to XmlPollingClient");
            TcpClient client = null;
            string failReason = string.Empty;
            try
            {
                // Serialize The Request And Prepare For Sending
                byte[] rawData = Common.SerializeAndPackage(request, logger);

                client = new TcpClient();
                client.Connect(configuration.StoreIntegrationServiceIpAddress, configuration.StoreIntegrationServiceTcpPort);
                client.SendTimeout = 2000;  /* Ms, Default is infinite */
                client.ReceiveTimeout = 500;  /* Ms, Default is infinite */

                NetworkStream ns = client.GetStream();
                ns.Write(rawData, 0, rawData.Length);
                logger.Info(@"Transport.Client: Request Sent to XmlPollingClient, Waiting For Reply");

                // Get The Response And Unwrap It
                DateTime start = DateTime.Now;
                while (!ns.DataAvailable)
                {
                    Thread.Sleep(250);
                    // Polls every 250 ms. With MaxResponseWaitSeconds of 5 it gives up after about
                    // twenty sleeps, leaving DataAvailable false, so the read loop below is
                    // skipped and the timeout reply is returned.
                    if (DateTime.Now.Subtract(start).TotalSeconds > configuration.MaxResponseWaitSeconds) break;
                }

                byte[] received = null;
                long receivedLength = 0;
                // Read until the length that heads the message has arrived, or the peer closes
                while (ns.DataAvailable || (receivedLength > 0 && (receivedLength < 8 || receivedLength < BitConverter.ToInt64(received, 0))))
                {
                    byte[] temp = new byte[client.ReceiveBufferSize];
                    // Each pass reads into a new buffer the size of the socket's receive buffer.
                    // If the frame is incomplete and no more bytes come, this read waits up to the
                    // 500 ms ReceiveTimeout and then throws, which ends in the catch below.
                    int bytesReceived = ns.Read(temp, 0, temp.Length);
                    if (bytesReceived > 0)
                    {
                        receivedLength += bytesReceived;

                        if (received == null)
                        {
                            // The first chunk is kept as it is, so received can be longer than the
                            // bytes actually read; the code after this relies on receivedLength,
                            // not on the array length.
                            received = temp;
                        }
                        else
                        {
                            byte[] originalBuffer = received;
                            // Each later chunk grows the array to exactly receivedLength, copying
                            // the old bytes first and the new ones after them.
                            int previousLength = (int)(receivedLength - bytesReceived);
                            received = new byte[receivedLength];
                            System.Buffer.BlockCopy(originalBuffer, 0, received, 0, previousLength);
                            System.Buffer.BlockCopy(temp, 0, received, previousLength, bytesReceived);
                        }
                    }
                    else break;
                }

                if (receivedLength > 0)
                {
                    // A reply that deserializes to a type other than a response casts to null
                    // here. It is then reported with the fail reason, or with a generic reason if
                    // none was set.
                    IServiceResponse response = Common.UnpackageAndDeserialize(received, receivedLength, ref failReason, logger) as IServiceResponse;
                    if (response == null)
                    {
                        return new ServiceResponse() { FailReason = !String.IsNullOrEmpty(failReason) ? failReason : "Unspecified Fail Reason" };
                    }

                    logger.InfoFormat(@"Transport.Client: Received Response From XmlPollingClient after {0} seconds", DateTime.Now.Subtract(start).TotalSeconds.ToString());
                    return response;
                }

                return new ServiceResponse() { FailReason = @"Transport.Client: - Timeout Expired Waiting For Reply From XmlPollingClient" };
            }
            catch (Exception e)
            {
                logger.Fatal(e);
                return new ServiceResponse() { FailReason = e.Message };
            }
            finally
            {
                if (client != null)
                {
                    Socket sock = client.Client;
                    if (sock != null && sock.Connected == true)
                    {
                        logger.Debug(@"Transport.Client: Closing Socket");
                        try
                        {
                            sock.Shutdown(SocketShutdown.Both);
                            sock.Close();
                        }
                        catch (Exception e)
                        {
                            logger.Fatal(e);
                        }
                    }

                    client.Close();
                }

                logger.Debug(@"Transport.Client: ExecuteRequest [END]");
            }
        }
    }
}
