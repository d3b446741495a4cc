using System;
using System.ServiceModel;
using Sage.Eb.SolviVan;
using Xunit;

namespace SolviVan.Tests
{
    // Starts the SM services stand-in in this process, where the client endpoints of this
    // assembly's config (the library's app.config) point.
    public sealed class StandInFixture : IDisposable
    {
        private readonly ServiceHost _host = SMServices.Program.Start();

        public void Dispose() => _host.Close();
    }

    public class OctaveInfoTests : IClassFixture<StandInFixture>
    {
        private const string Unknown = "Cet OctaveID n'existe pas !";

        [Fact]
        public void ValidateOctaveInfo_UnknownCustomer_Throws()
        {
            var ex = Assert.Throws<Exception>(() => new OctaveInfo().ValidateOctaveInfo("C0001", "SN0001", "FA0001"));
            Assert.Equal(Unknown, ex.Message);
        }

        [Fact]
        public void ValidateOctaveInfo2_UnknownCustomer_FalseWithLastException()
        {
            var info = new OctaveInfo();
            Assert.False(info.ValidateOctaveInfo2("C0001"));
            Assert.Equal(Unknown, info.LastException);
        }

        [Fact]
        public void GetOctaveInfo_UnknownCustomer_FalseAndFlagsCleared()
        {
            var info = new OctaveInfo { EbicsTS = true, Inactif = true };
            Assert.False(info.GetOctaveInfo("C0001"));
            Assert.Equal(Unknown, info.LastException);
            Assert.False(info.EbicsTS);
            Assert.False(info.Inactif);
        }

        // The service rejects an empty customer code with a fault: the first job lets it through,
        // the other two turn it into false and its message.
        [Fact]
        public void EmptyOctaveId_ServiceFault_ThrownOrKeptInLastException()
        {
            var info = new OctaveInfo();
            var fault = Assert.ThrowsAny<FaultException>(() => info.ValidateOctaveInfo("", "", ""));
            Assert.False(info.ValidateOctaveInfo2(""));
            Assert.Equal(fault.Message, info.LastException);
            var other = new OctaveInfo();
            Assert.False(other.GetOctaveInfo(""));
            Assert.Equal(fault.Message, other.LastException);
        }
    }
}
