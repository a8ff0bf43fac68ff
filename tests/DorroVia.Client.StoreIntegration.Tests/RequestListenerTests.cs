/*
 * Checks the in-store request transport over loopback TCP, once with a real RequestListener
 * answering through its FulfillRequest handler and once with a hand-written socket peer in its
 * place. Every test that connects first rewrites the secure settings store with the port it will
 * use, and only then builds the listener or the client's Configuration. Send starts the listener,
 * waits until it is active and stops it afterwards. AnsweredBy builds the reply frame itself, so
 * the client's reading and type checks can be tested on their own.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization.Formatters.Binary;
using System.Security.Cryptography;
using System.Threading;
using DorroVia.Client.StoreIntegration.Transport;
using DorroVia.POSLink.SecureConfiguration;
using log4net;
using Xunit;

namespace DorroVia.Client.StoreIntegration.Tests
{
    // The listener is built as the polling client builds it: default constructor, settings from
    // the store beside the dll in this test's output folder, pointed at a free loopback port.
    public class RequestListenerTests
    {
        static readonly ILog Log = LogManager.GetLogger("StoreIntegrationTests");

        static int StoreForLoopback()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            AppSettings settings = AppSettings.InitializeNew();
            settings.Password = "store";
            settings.SetValue("INSTORESERVICES", "SERVICEIPADDRESS", "127.0.0.1");
            settings.SetValue("INSTORESERVICES", "SERVICETCPPORT", port.ToString());
            settings.SetValue("INSTORESERVICES", "MAXWAITSECONDS", "5");
            // A failed save stops the test here with the store's own error text, not later as a
            // connection failure.
            Assert.True(settings.Save(), settings.LastErrorMessage);
            return port;
        }

        /// <summary>
        /// Returns whatever the client reports, which may be a FailReason instead of a reply.
        /// </summary>
        static IServiceResponse Send(RequestListener listener, string contents)
        {
            listener.StartListening();
            try
            {
                while (!listener.IsActive) Thread.Sleep(50);
                Thread.Sleep(300);
                var request = new ServiceRequest { RequestContents = contents };
                return Transport.Client.ExecuteRequest(request, new Configuration(), Log);
            }
            finally
            {
                // Runs even when ExecuteRequest throws, so the listener is always stopped.
                listener.StopListening();
            }
        }

        [Fact]
        public void ListenerAnswersThroughItsFulfillRequestHandler()
        {
            StoreForLoopback();
            var listener = new RequestListener();
            // The wrapped echo proves the answer came from this subscriber and not from the
            // listener itself.
            listener.FulfillRequest += request => new ServiceResponse { ReplyContents = "<POSRESPONSE>" + request.RequestContents + "</POSRESPONSE>" };

            IServiceResponse response = Send(listener, "<POSREQUEST><POSSTATUS/></POSREQUEST>");

            Assert.Null(response.FailReason);
            Assert.Equal("<POSRESPONSE><POSREQUEST><POSSTATUS/></POSREQUEST></POSRESPONSE>", response.ReplyContents);
        }

        [Fact]
        public void ListenerReadsARequestLargerThanItsBuffer()
        {
            StoreForLoopback();
            var listener = new RequestListener();
            listener.FulfillRequest += request => new ServiceResponse { ReplyContents = request.RequestContents };
            // Echoing 20000 characters back unchanged means any part lost or misordered while
            // reading makes the assertion fail.
            string contents = "<POSREQUEST NOTE=\"" + new string('x', 20000) + "\"><POSSTATUS/></POSREQUEST>";

            IServiceResponse response = Send(listener, contents);

            Assert.Null(response.FailReason);
            Assert.Equal(contents, response.ReplyContents);
        }

        // The listener's side played by hand: a reply framed as the transport frames it (length,
        // SHA-1 of the payload, the serialized object), written in two parts with a pause between.
        static IServiceResponse AnsweredBy(object reply)
        {
            // This test's own TcpListener takes the stored port, so the client reaches the
            // hand-written peer and no RequestListener is involved.
            int port = StoreForLoopback();
            var payload = new MemoryStream();
            new BinaryFormatter().Serialize(payload, reply);
            // 28 header bytes are the 8-byte long length and the 20-byte SHA-1 digest; the length
            // is that of the whole frame, so a 100-byte payload gives 128.
            byte[] frame = new byte[payload.Length + 28];
            BitConverter.GetBytes(frame.LongLength).CopyTo(frame, 0);
            new SHA1Managed().ComputeHash(payload.ToArray()).CopyTo(frame, 8);
            payload.ToArray().CopyTo(frame, 28);

            var peer = new TcpListener(IPAddress.Loopback, port);
            peer.Start();
            var answer = new Thread(() =>
            {
                using (Socket s = peer.AcceptSocket())
                {
                    s.Receive(new byte[8191]);
                    // The first write carries the header and 12 payload bytes; the rest follows
                    // 300 ms later, so the client must keep reading up to the stated length.
                    s.Send(frame, 0, 40, SocketFlags.None);
                    Thread.Sleep(300);
                    s.Send(frame, 40, frame.Length - 40, SocketFlags.None);
                }
            });
            answer.Start();
            try
            {
                return Transport.Client.ExecuteRequest(new ServiceRequest { RequestContents = "<POSREQUEST><POSSTATUS/></POSREQUEST>" }, new Configuration(), Log);
            }
            finally
            {
                // Join comes before Stop so the peer finishes its writes before the listening
                // socket closes.
                answer.Join();
                peer.Stop();
            }
        }

        [Fact]
        public void ClientReadsAReplyThatArrivesInTwoParts()
        {
            IServiceResponse response = AnsweredBy(new ServiceResponse { ReplyContents = "<POSRESPONSE>" + new string('x', 5000) + "</POSRESPONSE>" });

            Assert.Null(response.FailReason);
            Assert.Equal("<POSRESPONSE>" + new string('x', 5000) + "</POSRESPONSE>", response.ReplyContents);
        }

        [Fact]
        public void ClientBuildsNoTypeButTheServiceResponseFromAReply()
        {
            // A Version deserializes but is not a ServiceResponse, so the client must refuse it
            // and name its type.
            IServiceResponse response = AnsweredBy(new Version(1, 2));

            Assert.Equal("Bad Message Received; Type Not Allowed (System.Version)", response.FailReason);
        }

        [Fact]
        public void ListenerWithoutSubscriberRepliesWithTheReason()
        {
            StoreForLoopback();

            // With no handler attached, the listener answers with a fail reason of its own.
            IServiceResponse response = Send(new RequestListener(), "<POSREQUEST><POSSTATUS/></POSREQUEST>");

            Assert.Equal("No Fulfillment Subscriber", response.FailReason);
        }

        [Fact]
        public void ListenerRefusesAnInvalidStore()
        {
            // Without the store file the constructor throws; the other tests here write the store
            // again through StoreForLoopback.
            File.Delete(AppSettings.SecureConfigurationPath());

            var e = Assert.Throws<ApplicationException>(() => new RequestListener());
            Assert.Equal("Configuration Is Invalid", e.Message);
        }
    }
}
