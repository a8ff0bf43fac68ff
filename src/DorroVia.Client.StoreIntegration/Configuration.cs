/*
 * Loads store-integration connection settings from a secured settings store into read-only
 * properties. The constructor runs the load on its own single-threaded-apartment thread and waits
 * for it to finish, so every value is in place once construction returns. ToString shows only the
 * connection and logging values, not the site, password or token.
 */
using System;
using System.Threading;
using DorroVia.POSLink.SecureConfiguration;

namespace DorroVia.Client.StoreIntegration
{
    public class Configuration : IConfiguration
    {

        public int MaxResponseWaitSeconds { get; private set; }

        public string StoreIntegrationServiceIpAddress { get; private set; }

        public int StoreIntegrationServiceTcpPort { get; private set; }

        public string SiteId { get; private set; }

        public string Password { get; private set; }

        public string Token { get; private set; }

        public bool ProcessUnencryptedRequests { get; private set; }

        public bool IsValid { get; private set; }

        public int LoggingLevel { get; private set; }

        public Configuration()
        {
            // Stays false when the settings store fails to open, reports itself invalid or fails
            // while a value is read (the reading thread then ends without rethrowing). Values not
            // read keep their type default, so callers check IsValid before use.
            IsValid = false;
            try 
            {
                // DoWork runs on a new STA thread and Join blocks the constructor until it ends,
                // so the properties are final before the object is handed out.
                var thread = new Thread(DoWork);
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            catch(Exception ex)
            {
                Console.WriteLine(ex);
                // Only failures in creating, starting or joining the thread reach here; exceptions
                // inside DoWork are caught there and never surface.
                throw;
            }
        }

        /// <summary>
        /// With the fallback values in use this yields, for example,
        /// "IpAddress:x;TcpPort:8047;MaxWait:20;LogLevel:0".
        /// </summary>
        public override string ToString()
        {
            return string.Format("IpAddress:{0};TcpPort:{1};MaxWait:{2};LogLevel:{3}",
                                  StoreIntegrationServiceIpAddress,
                                  StoreIntegrationServiceTcpPort,
                                  MaxResponseWaitSeconds,
                                  LoggingLevel
                );
        }

        void DoWork()
        {
            try
            {
                IAppSettings settings = AppSettings.AuthorizedInternalOpen();
                if (settings == null)
                {
                    Console.WriteLine("Secure Configuration Failed To Open!");
                    return;
                }
                if (!settings.IsValid)
                {
                    Console.WriteLine (string.Format ("Application Configuration Is Not Valid: {0}", settings.LastErrorMessage));
                    return;
                }

                // GetInt32 and GetBoolValue take a fallback (debug level 0, port 8047, wait 20
                // seconds, unencrypted off); the GetValue reads get none.
                LoggingLevel = settings.GetInt32("GENERAL", "DEBUGLEVEL", 0);
                StoreIntegrationServiceIpAddress = settings.GetValue("INSTORESERVICES", "SERVICEIPADDRESS");
                StoreIntegrationServiceTcpPort = settings.GetInt32("INSTORESERVICES", "SERVICETCPPORT", 8047);
                MaxResponseWaitSeconds = settings.GetInt32("INSTORESERVICES", "MAXWAITSECONDS", 20);
                Token = settings.GetValue ("INSTORESERVICES", "TOKEN");
                ProcessUnencryptedRequests = settings.GetBoolValue ("INSTORESERVICES", "PROCESSUNENCRYPTEDREQUESTS", false);
                // Set only after every read succeeds; a throw midway leaves earlier values
                // assigned but IsValid false.
                IsValid = true;

                Thread.Sleep (100);

            }
            catch(Exception ex)
            {
                Console.WriteLine(ex);
                return;
            }
        }
    }
}
