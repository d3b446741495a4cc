// Stand-in for the SM Tiers and SM Commerce web services, the outside vendor's customer and licence
// servers that Sage.Eb.SolviVan.OctaveInfo checks a licence against. It answers on this machine only the
// operations OctaveInfo calls, and always refuses: no customer, no serial number, no product line, no
// invoice. No setting or input makes it grant a licence.
using System;
using System.Configuration;
using System.ServiceModel;
using System.ServiceModel.Configuration;
using System.Threading;
using Sage.Eb.SolviVan.MCommerceSoap;
using Sage.Eb.SolviVan.MTiersSoap;

namespace SMServices
{
    [ServiceContract(Name = "ISMTiers")]
    public interface ISMTiersRefusing
    {
        [OperationContract]
        MTiers GetTiersByTiersCodeTiers(string code, TypeTiersEntity ask);

        [OperationContract]
        MTiers GetTiersByNumeroSerie(string serial, TypeTiersEntity ask);

        [OperationContract]
        MParc GetParcByTiersDetenteurPivotIdFilterX(long pivotid, TypeLigneParcEntity ask, string morefilter);
    }

    [ServiceContract(Name = "ISMCommerce")]
    public interface ISMCommerceRefusing
    {
        [OperationContract]
        MPiece GetPieceByNumPiece(string numpiece, TypePieceEntity ask);
    }

    [ServiceBehavior(IncludeExceptionDetailInFaults = true)]
    public class RefusingServices : ISMTiersRefusing, ISMCommerceRefusing
    {
        // A request without a customer code is rejected; any other code is unknown.
        public MTiers GetTiersByTiersCodeTiers(string code, TypeTiersEntity ask)
        {
            if (string.IsNullOrWhiteSpace(code))
                throw new FaultException("Code tiers obligatoire.");
            return null;
        }

        // No serial number belongs to a customer.
        public MTiers GetTiersByNumeroSerie(string serial, TypeTiersEntity ask) => null;

        // No customer holds a product line.
        public MParc GetParcByTiersDetenteurPivotIdFilterX(long pivotid, TypeLigneParcEntity ask, string morefilter) => null;

        // No invoice exists.
        public MPiece GetPieceByNumPiece(string numpiece, TypePieceEntity ask) => null;
    }

    public static class Program
    {
        // Opens both services on the addresses the client endpoints of this program's config name.
        public static ServiceHost Start()
        {
            var host = new ServiceHost(typeof(RefusingServices));
            var client = (ClientSection)ConfigurationManager.GetSection("system.serviceModel/client");
            foreach (ChannelEndpointElement endpoint in client.Endpoints)
            {
                Type contract = endpoint.Contract.EndsWith("ISMTiers") ? typeof(ISMTiersRefusing) : typeof(ISMCommerceRefusing);
                host.AddServiceEndpoint(contract, new BasicHttpBinding(), endpoint.Address);
                Console.WriteLine("SM services stand-in (always refuses): " + endpoint.Address);
            }
            host.Open();
            return host;
        }

        static void Main()
        {
            using (Start())
                Thread.Sleep(Timeout.Infinite);
        }
    }
}
