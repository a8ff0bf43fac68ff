/*
 * Contract that parses a text payload into an order request, given a logger.
 */
using SyreRio.Common.Log4Net;

namespace DorroVia.Common.InfrastructureServices.OrderProcessing
{
    public interface IService
    {
        IOrderRequest Deserialize(string contents, ILog logger);
    }
}
