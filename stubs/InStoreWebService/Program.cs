// Stand-in for the in-store web service that calls the polling client (part 004): it sends one
// XML request file through part 005's Transport.Client.ExecuteRequest, to the address and port of
// the settings store (INSTORESERVICES/SERVICEIPADDRESS, SERVICETCPPORT), and prints the reply, or
// the fail reason with exit code 1.
// Usage: mono InStoreWebService.exe <request.xml>
using System;
using System.IO;
using DorroVia.Client.StoreIntegration;
using DorroVia.Client.StoreIntegration.Transport;
using log4net;

namespace InStoreWebService
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: InStoreWebService.exe <request.xml>");
                return 2;
            }
            var configuration = new Configuration();
            if (!configuration.IsValid)
            {
                Console.WriteLine("FAIL: Configuration Is Invalid");
                return 1;
            }
            var request = new ServiceRequest { RequestContents = File.ReadAllText(args[0]) };
            IServiceResponse response = Client.ExecuteRequest(request, configuration, LogManager.GetLogger("InStoreWebService"));
            if (!string.IsNullOrEmpty(response.FailReason))
            {
                Console.WriteLine("FAIL: " + response.FailReason);
                return 1;
            }
            Console.WriteLine(response.ReplyContents);
            return 0;
        }
    }
}
